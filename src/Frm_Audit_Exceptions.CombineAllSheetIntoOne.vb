' Merges the worksheets named in Ary_SelectedWorkSheetNames into one new sheet placed after the
' active sheet, then deletes those source sheets. Each source's used range is pasted into column B
' of the combined sheet, and column A gets the source sheet name on the first row of each block.
' Blank cells in column A are then filled downward, so every row carries its sheet name.
' Ary_SelectedCells collects the addresses of the name cells so they can be shaded at the end.
' Failures in most steps fall into empty Catch blocks, and only a failure in the outer block shows
' a message box.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Combine All Columns"
    Private Sub CombineAllSheetIntoOne()
        GlobalVariable1.STartProgressBar()
        ' Cleared so that name-cell addresses from an earlier run are not shaded again in the loop
        ' near the end.
        Ary_SelectedCells.Clear()
        Try
            'Here i am creating new sheet where all combined worksheet will be pasted
            Dim SourceSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Because the new sheet becomes active, every later ActiveSheet reference before the
            ' copy loop points to the combined sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SourceSheetName))
            Dim RoundOff As String = "TV_StkItemsUsedOnlyCurrYr"
            ' The sheet name is the "Vch_" prefix plus the value stored in
            ' GlobalVariable1.ListOfSheetNames under this key.
            Dim SheetNameGivenToCombineSheet As String = "Vch_" & GlobalVariable1.ListOfSheetNames(RoundOff)
            Globals.ThisAddIn.Application.ActiveSheet.name = SheetNameGivenToCombineSheet
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' When the two counts match, the sheet gets only a bold "No Records Found" and the
                ' source sheets are left in place. EndProgressBar is called here because Exit Sub
                ' skips the call at the end of the method.
                If EmptyStatus.Count = CountOfStockItems Then
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            ' This header labels column A, which will hold the source sheet names.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim LastRowNumber As Integer = 0
            For Loop1 As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim WorksheetName As String = Ary_SelectedWorkSheetNames(Loop1).ToString
                ' Every "$" is removed so that the stored name matches the workbook's sheet name.
                WorksheetName = WorksheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
                'Go to the active cell and select all used column
                Dim UsedRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' A single-cell used range has an address like "$A$1" with no colon. Repeating it
                ' as "$A$1:$A$1" guarantees that the split below has an index 1.
                If Not UsedRange.Contains(":") Then UsedRange &= ":" & UsedRange
                Dim UsedRangeAfterSplit() As String = UsedRange.Split(":")
                ' The end cell loses its "$" signs, so "$A$1:$F$20" yields "F20".
                UsedRangeAfterSplit(1) = UsedRangeAfterSplit(1).Replace("$", "")
                ' Only the first sheet is copied from row 1 and brings its header row. Later
                ' sheets start at A2, so their headers are skipped. The copy always starts at
                ' column A.
                If Loop1 = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & UsedRangeAfterSplit(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & UsedRangeAfterSplit(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(SheetNameGivenToCombineSheet).Select()
                ' Pasting at column B shifts each block one column right, which keeps column A
                ' free for names. Example: the first sheet, A1:F20, lands in B1:G20, and
                ' LastRowNumber becomes 20. A second sheet, A2:F15, then lands in B21:G34.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LastRowNumber + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' For the first sheet the name goes in A2, its first data row below the header.
                ' Later names go at LastRowNumber+1, so the example above gives A2 and A21.
                If Loop1 = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowNumber + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & LastRowNumber + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowNumber + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & LastRowNumber + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = WorksheetName
                ' The used range of the combined sheet starts at A1, so its row count equals the
                ' last filled row.
                LastRowNumber = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next
            Try
                Dim StartCol As String = Nothing
                Dim EndCol As String = Nothing
                Dim StartRow As Integer = 1
                Dim EndRow As Integer = LastRowNumber
                Dim LastColNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                StartCol = "WorkSheetName"
                EndCol = Regex.Replace(StartCol, "[^A-Za-z0-9_]", "")
                Dim GoToCombinedSht = Globals.ThisAddIn.Application.Worksheets(SheetNameGivenToCombineSheet).Select
                ' StartRow (1) is used as the column index here, so this range is A3 down to
                ' A{EndRow} on the combined sheet.
                Dim CombineSheetRange1 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, StartRow), Globals.ThisAddIn.Application.Cells(EndRow, StartRow))
                GoToCombinedSht = Nothing
                CombineSheetRange1.Select()
                Dim NumberFormatStatus As String = Nothing
                ' The number format of the top cell is saved so it can be reapplied to the cells
                ' filled below.
                NumberFormatStatus = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim CellValue As String = Nothing
                Try
                    ' Cells whose value reads as empty (VB treats Nothing = "" as True) are
                    ' cleared, so that SpecialCells sees them as blank.
                    For Each Rg1 As Range In CombineSheetRange1
                        CellValue = Rg1.Value
                        If CellValue = "" Then
                            Rg1.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim StartRowOfCombineSheet As Integer = 1
                CombineSheetRange1.Select()
                Try
                    ' The row of the first empty cell is taken from its address. For "$A$5",
                    ' splitting on "$" gives "", "A", "5", so index 2 is 5. If no cell is empty
                    ' the value stays 1, SpecialCells finds no blanks and raises an error, and the
                    ' Catch absorbs it.
                    For Each Rg1 As Range In CombineSheetRange1
                        CellValue = Rg1.Value
                        If CellValue = "" Then
                            StartRowOfCombineSheet = Split(Rg1.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim GoToCombinedSht1 = Globals.ThisAddIn.Application.Worksheets(SheetNameGivenToCombineSheet).Select
                Dim CombineSheetRange12 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(StartRowOfCombineSheet, StartRow), Globals.ThisAddIn.Application.Cells(EndRow, StartRow))
                GoToCombinedSht1 = Nothing
                CombineSheetRange12.Select()
                Try
                    ' Each blank gets =R[-1]C, which copies the cell above and cascades downward.
                    ' Example: A2 "Sheet1" with A3:A20 blank gives "Sheet1" on every row until
                    ' A21. Assigning .Value = .Value then turns the formulas into fixed text.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With CombineSheetRange12
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormatStatus
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            Try
                ' The formats of B2 are copied onto A2 down to the last row, so the name column
                ' matches the first data column. B1's format goes to A1 next.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRowNumber & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Try
                ' The name cells are shaded after the format paste, so their fill marks where each
                ' sheet's block begins.
                For LoopCount As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim CellAddress As String = Ary_SelectedCells(LoopCount).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(CellAddress & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Constants.xlBoth
                        .PatternColorIndex = Constants.xlAutomatic
                        .ThemeColor = XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception

            End Try
            Try

                ' The row count is read again after the fill, and column A from row 2 down is set
                ' to plain left alignment.
                Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowCount & "").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Constants.xlLeft
                    .VerticalAlignment = Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' Alerts are turned off so that Excel deletes each source sheet without asking for
                ' confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For Loop1 As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim WorksheetName As String = Ary_SelectedWorkSheetNames(Loop1).ToString.Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(WorksheetName).Delete()
                Next
                Globals.ThisAddIn.Application.Sheets(SheetNameGivenToCombineSheet).Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' This shows failures from any step that has no inner Try. The method still reaches
            ' EndProgressBar after the message.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        GlobalVariable1.EndProgressBar()
    End Sub
#End Region
End Class
