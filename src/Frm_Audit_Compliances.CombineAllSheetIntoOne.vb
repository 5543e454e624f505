' Merges the worksheets listed in Ary_SelectedWorkSheetNames into one new sheet, inserted after
' the active sheet and named "Vch_" plus the ListOfSheetNames entry for "TV_NegativeStock". Each
' source's used range is pasted from column B down, one block under the last. Only the first block
' keeps its header row. Column A gets the source sheet name at each block's first data row, then
' blanks below are filled downward so every row names its sheet. The marker cells are then shaded,
' formats copied from column B, and the source sheets deleted; most Excel failures are swallowed
' by empty Catch blocks.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub CombineAllSheetIntoOne()
        STartProgressBar()
        ' Holds the addresses of this run's sheet-name marker cells; it is cleared so an earlier
        ' run's addresses are not shaded on this new sheet.
        Ary_SelectedCells.Clear()
        Try
            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The added sheet becomes the active sheet, which the following ActiveSheet calls
            ' depend on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActiveSheetName))
            Dim Vch_No As String = "TV_NegativeStock"
            Dim SheetName As String = "Vch_" & ListOfSheetNames(Vch_No)
            Globals.ThisAddIn.Application.ActiveSheet.name = SheetName
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' When the empty count equals the stock item count, the new sheet holds only a
                ' message and the method exits before the deletion loop, so the source sheets are
                ' kept.
                If EmptyStatus.Count = CountOfStockItems Then
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim LastrowCount As Integer = 0
            For I = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim SelectedSheet As String = Ary_SelectedWorkSheetNames(I).ToString
                ' A "$" is stripped from each listed name before it is used as a sheet name, here
                ' and in the deletion loop.
                SelectedSheet = SelectedSheet.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(SelectedSheet).Select()
                Dim RowAndColumn As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' UsedRange.Address reads like "$A$1:$F$20", so index 1 becomes "F20" once "$" is
                ' removed. A single-cell used range has no colon, so its address is doubled to
                ' give the same form.
                If Not RowAndColumn.Contains(":") Then RowAndColumn &= ":" & RowAndColumn
                ' For "$A$1:$F$20" the split gives "$A$1" and "$F$20", and index 1 becomes "F20".
                ' The copy always starts in column A whatever the used range's own start.
                Dim InnerIndex As String() = RowAndColumn.Split(":")
                InnerIndex(1) = InnerIndex(1).Replace("$", "")
                ' The first sheet is copied from row 1 with its header. Later sheets start at row
                ' 2 so their headers are not repeated.
                If I = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & InnerIndex(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & InnerIndex(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                ' LastrowCount is 0 on the first pass, so the first block lands at B1 beside the
                ' "WorkSheetName" header in A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LastrowCount + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' Example: a first sheet ending at F20 fills B1:G20 and is tagged at A2, below the
                ' header. A second sheet's block then starts at B21 and is tagged at A21.
                If I = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastrowCount + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & LastrowCount + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastrowCount + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & LastrowCount + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = SelectedSheet

                ' This reads the merged sheet's row count, which is correct because its used range
                ' begins at A1.
                LastrowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.Sheets(SelectedSheet).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next
            Try
                Dim WorkSheet_Name As String = Nothing
                Dim Ware_House As String = Nothing
                Dim FromColumn As Integer = 1
                ' Despite its name, ToColumn is the merged sheet's last row and bounds the column
                ' A ranges below.
                Dim ToColumn As Integer = LastrowCount
                Dim ColumnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                WorkSheet_Name = "WorkSheetName"
                Ware_House = Regex.Replace(WorkSheet_Name, "[^A-Za-z0-9_]", "")
                Dim Rng As Global.Microsoft.Office.Interop.Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    ' Row 3 is the start because A1 holds the header and A2 the first sheet name.
                    Rng = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, FromColumn), Globals.ThisAddIn.Application.Cells(ToColumn, FromColumn))
                End With
                Dim cell As Global.Microsoft.Office.Interop.Excel.Range
                Rng.Select()
                Dim dataFormat As String = Nothing
                ' The number format of the active cell, the first cell of Rng, is kept so it can
                ' be put back on the filled cells.
                dataFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim val As String = Nothing
                Try
                    For Each cell In Rng
                        val = cell.Value
                        ' Cells that read as empty text are cleared, so they count as blanks for
                        ' SpecialCells below.
                        If val = "" Then
                            cell.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim mRow As Integer = 1
                Rng.Select()
                Try
                    For Each cell In Rng
                        val = cell.Value
                        If val = "" Then
                            ' For an address such as "$A$5", splitting on "$" gives "", "A" and
                            ' "5", so index 2 is the row. If no empty cell is found, mRow stays 1.
                            mRow = Split(cell.Address(), "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim Rngn As Global.Microsoft.Office.Interop.Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    'Define the range to be pasted '
                    Rngn = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(mRow, FromColumn), Globals.ThisAddIn.Application.Cells(ToColumn, FromColumn))
                End With
                'Select the Destination where the data is to be pasted
                Rngn.Select()
                Try
                    ' If the range has no blank cells, SpecialCells raises an error and this block
                    ' is skipped.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Each selected blank gets a formula pointing at the cell above. A run of
                    ' blanks therefore chains back up to the sheet name that starts its block.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Writing the values back turns the fill formulas into plain text, so the
                    ' names no longer depend on neighbouring cells.
                    Rngn.Value = Rngn.Value
                    Globals.ThisAddIn.Application.Selection.NumberFormat = dataFormat
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            Try
                ' The format of B2, the first data cell, is copied to the column A data rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastrowCount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Global.Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Global.Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try
            ' The header format in B1 is copied to the "WorkSheetName" header in A1.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Global.Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Global.Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Try
                ' Only the recorded marker cells are shaded, so each block's first row stands out
                ' from the filled-down names.
                For I = 0 To Ary_SelectedCells.Count - 1
                    Dim CellName As String = Ary_SelectedCells(I).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & CellName & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception

            End Try

            Try

                ' The row count is read again here because the used range may have changed since
                ' LastrowCount was taken.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & "").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' Alerts are turned off so deleting each source sheet does not stop for a
                ' confirmation prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For I = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim SelectedSheet As String = Ary_SelectedWorkSheetNames(I).ToString.Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(SelectedSheet).Delete()
                Next
                ' The merged sheet is selected again so it is left active once its source sheets
                ' are gone.
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Only errors that escape the inner handlers reach this message box. The progress bar
            ' is still ended below.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        EndProgressBar()
    End Sub
End Class
