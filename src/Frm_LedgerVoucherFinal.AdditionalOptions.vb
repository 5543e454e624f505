' Post-processes the data sheet that is active in the host Excel instance by adding a header row
' and six per-row statistic columns: Count, Sum, Average, Minimum, Maximum and MVF, each computed
' across every cell to the right of the label columns. The layout depends on shared state. When
' gReGroupBy is empty or DB_Trendline21 is "Summary", one label column is kept and the statistics
' fill B:G; otherwise two label columns are kept and the statistics fill C:H. Formulas are filled
' down and frozen to values, and then DB_Trendline10, DB_Trendline11 and DB_Trendline14 can filter
' rows into a replacement sheet and drop statistic columns. Most steps sit in empty Try blocks, so
' a failing step is skipped and the next one runs on whatever sheet state remains.
Imports System.Runtime.InteropServices.ComTypes
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.Net.WebRequestMethods
Imports Newtonsoft
Partial Public Class Frm_LedgerVoucherFinal
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Works entirely through Selection and ActiveSheet, so each Select call decides what the
        ''' following line acts on; reordering or removing a Select changes which cells get
        ''' formatted, filled or deleted.
        ''' </summary>
        Private Sub AdditionalOptions()
            ' Alerts are suppressed so the later column and sheet deletions run without a
            ' confirmation prompt, and screen updating is paused while cells are edited; both are
            ' switched back on only at the end of the method.
            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
                .ScreenUpdating = False
            End With
            Try
                Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
            Catch ex As Exception

            End Try
            ' Pushes all existing rows down by one, so row 1 becomes the new header row and the
            ' first data row moves to row 2, which is where the formulas below start.
            Globals.ThisAddIn.Application.Rows("1:1").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Try
                ' The two conditions are exhaustive: if the first is false, gReGroupBy must be
                ' non-empty, so exactly one branch runs here and in each later block that repeats
                ' this test.
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    ' Six inserts at column B shift the original column B to H, leaving B:G empty
                    ' for the six statistics while column A keeps the row label.
                    Globals.ThisAddIn.Application.Columns("B:B").Select
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' A1 labels the kept label column with DB_Trendline5, and B1:G1 get the
                    ' statistic names in the same order as the formulas written to row 2.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" & DB_Trendline5 & ""


                    Globals.ThisAddIn.Application.Range("B1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                    Globals.ThisAddIn.Application.Range("C1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sum"
                    Globals.ThisAddIn.Application.Range("D1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Average"
                    Globals.ThisAddIn.Application.Range("E1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Minimum"
                    Globals.ThisAddIn.Application.Range("F1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Maximum"
                    Globals.ThisAddIn.Application.Range("G1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MVF"
                    Globals.ThisAddIn.Application.Range("A1:G1").Select
                    ' The number format "0" set here is overridden later for the Average and MVF
                    ' columns.
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    ' Leaving A1:G1 selected is required, because the bold, alignment and fill
                    ' settings after this Try block are applied to whatever is selected at that
                    ' point.
                    Globals.ThisAddIn.Application.Range("A1:G1").Select
                ElseIf gReGroupBy <> "" Then
                    ' With a regroup column, columns A and B are both labels, so the six inserts
                    ' go at C and push the original data from C to I.
                    Globals.ThisAddIn.Application.Columns("C:C").Select
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' The stripped value is written back to the shared gReGroupBy, so the later
                    ' gReGroupBy checks in this method test the bracket-free text, e.g. "[Region]"
                    ' becomes "Region".
                    gReGroupBy = gReGroupBy.Replace("[", "")
                    gReGroupBy = gReGroupBy.Replace("]", "")
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" & gReGroupBy & ""
                    Globals.ThisAddIn.Application.Range("B1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" & DB_Trendline5 & ""

                    Globals.ThisAddIn.Application.Range("C1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                    Globals.ThisAddIn.Application.Range("D1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sum"
                    Globals.ThisAddIn.Application.Range("E1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Average"
                    Globals.ThisAddIn.Application.Range("F1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Minimum"
                    Globals.ThisAddIn.Application.Range("G1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Maximum"
                    Globals.ThisAddIn.Application.Range("H1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MVF"
                    Globals.ThisAddIn.Application.Range("A1:H1").Select
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    ' Selects the eight header cells A1:H1 for the formatting that follows the Try
                    ' block.
                    Globals.ThisAddIn.Application.Range("A1:H1").Select
                End If
            Catch ex As Exception

            End Try

            ' Applies bold, centring and a solid fill to the current selection, which is the
            ' header row if the branch above completed.
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlBottom
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            With Globals.ThisAddIn.Application.Selection.Interior
                .Pattern = Excel.Constants.xlBoth
                .PatternColorIndex = Excel.Constants.xlAutomatic
                .Color = 65535
                .TintAndShade = 0
                .PatternTintAndShade = 0
            End With
            ' i stays 0 if reading the used range fails, which would make the fill and filter
            ' ranges below invalid; those steps are inside Try blocks.
            Dim i As Integer = 0
            Try
                ' The used-range row count is treated as the last data row, which holds only when
                ' the used range starts at row 1; after the header insert this count includes the
                ' header.
                i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B2").Select
                    ' Offsets are relative to each formula's own column: from B (column 2), RC[6]
                    ' is H and RC[16382] is column 16384, the last sheet column. C uses 5/16381, D
                    ' uses 4/16380 and so on, so every statistic covers exactly H through the
                    ' sheet's end.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[6]:RC[16382])"
                    Globals.ThisAddIn.Application.Range("C2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[5]:RC[16381])"
                    Globals.ThisAddIn.Application.Range("D2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[4]:RC[16380])"
                    Globals.ThisAddIn.Application.Range("E2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[3]:RC[16379])"
                    Globals.ThisAddIn.Application.Range("F2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[2]:RC[16378])"
                    Globals.ThisAddIn.Application.Range("G2").Select
                    ' MVF is (Maximum − Minimum) / Minimum from the two cells to its left, e.g.
                    ' min 4 and max 10 give (10 − 4) / 4 = 1.5; a minimum of 0 yields #DIV/0!.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                    Globals.ThisAddIn.Application.Range("B2:G2").Select
                    Try
                        ' Copies the row-2 formulas down to row i; relative references keep each
                        ' row reading its own data cells.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & i & ""))
                    Catch ex As Exception

                    End Try


                    ' Copying the filled block and pasting it over itself as values replaces the
                    ' formulas with fixed numbers, so the later sheet copy and column deletions
                    ' move results rather than formulas.
                    Globals.ThisAddIn.Application.Range("B2:G" & i & "").Select()
                    Try
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.Range("B2").Select
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                            False, Transpose:=False)
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Try
                        ' Column D (Average) shows whole numbers and column G (MVF) shows two
                        ' decimals.
                        Globals.ThisAddIn.Application.Columns("D:D").Select
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                        Globals.ThisAddIn.Application.Columns("G:G").Select
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                        Globals.ThisAddIn.Application.Range("A1").Select
                    Catch ex As Exception

                    End Try
                ElseIf gReGroupBy <> "" Then

                    Globals.ThisAddIn.Application.Range("C2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[6]:RC[16381])"
                    Globals.ThisAddIn.Application.Range("D2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[5]:RC[16380])"
                    Globals.ThisAddIn.Application.Range("E2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[4]:RC[16379])"
                    Globals.ThisAddIn.Application.Range("F2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[3]:RC[16378])"
                    Globals.ThisAddIn.Application.Range("G2").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[2]:RC[16377])"
                    Globals.ThisAddIn.Application.Range("H2").Select
                    ' Same MVF ratio as the summary layout, now (G − F) / F, with the same
                    ' divide-by-zero case.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                    Globals.ThisAddIn.Application.Range("C2:H2").Select
                    Try
                        ' Fills C2:H2 down to row i.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & i & ""))
                    Catch ex As Exception

                    End Try

                    ' Freezes C2:H(i) to values in the same way as the summary layout.
                    Globals.ThisAddIn.Application.Range("C2:H" & i & "").Select()
                    Try
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.Range("C2").Select
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                            False, Transpose:=False)
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.Cells(1, 1).Select
                    Try
                        ' In this layout, Average is column E and MVF is column H.
                        Globals.ThisAddIn.Application.Columns("E:E").Select
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                        Globals.ThisAddIn.Application.Columns("H:H").Select
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                        Globals.ThisAddIn.Application.Range("A1").Select
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            Try
                ' The "Occurence" option keeps only rows whose Count exceeds the DB_Trendline11
                ' threshold and rebuilds the sheet from them.
                If DB_Trendline10 = "Occurence" Then
                    If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                        Globals.ThisAddIn.Application.Range("B1").Select
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                        ' Field 2 of A1:F(i) is column B, the Count column, so with DB_Trendline11
                        ' = "3" the visible rows are those with a count above 3, plus the header.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & i & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Range("A1").Select
                        ' Only the visible cells are copied, so hidden rows are left out of the
                        ' paste into the new sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy


                        Dim ws1 As String
                        Dim ws As String
                        ' The replacement sheet's temporary name is the current name with "$"
                        ' removed and "_EC" appended, passed through ListOfSheetNames; that result
                        ' is used as is.
                        ws1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ws = ws1.Replace("$", "")
                        ws = ws & "_EC"
                        ws = ListOfSheetNames(ws)
                        ' The first argument (Before) is omitted and the second is the active
                        ' sheet, so the new sheet is added directly after it and becomes active,
                        ' ready to receive the paste.
                        Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        Globals.ThisAddIn.Application.ActiveSheet.Paste
                        Globals.ThisAddIn.Application.ActiveSheet.name = ws
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
                        Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit
                        ' Deleting a sheet would otherwise show a confirmation prompt.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Deleting the original sheet frees its name, so the filtered copy can be
                        ' renamed to it; the net effect is that the sheet is replaced in place
                        ' under the same name.
                        Globals.ThisAddIn.Application.Sheets(ws1).Delete
                        Globals.ThisAddIn.Application.Sheets(ws).Activate
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws1
                    ElseIf gReGroupBy <> "" Then

                        Globals.ThisAddIn.Application.Range("C1").Select
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                        ' Field 3 of A1:G(i) is column C, which holds Count in the regroup layout.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & i & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy


                        Dim ws2 As String
                        Dim ws3 As String
                        ' Same replace-in-place sequence as the summary branch, using the regroup
                        ' sheet's names.
                        ws2 = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ws3 = ws2.Replace("$", "")
                        ws3 = ws3 & "_EC"
                        ws3 = ListOfSheetNames(ws3)
                        Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        Globals.ThisAddIn.Application.ActiveSheet.Paste
                        Globals.ThisAddIn.Application.ActiveSheet.name = ws3
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select
                        Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' After this, ActiveSheet is the filtered copy, so the column deletions
                        ' below act on it.
                        Globals.ThisAddIn.Application.Sheets(ws2).Delete
                        Globals.ThisAddIn.Application.Sheets(ws3).Activate
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ws2

                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    .ScreenUpdating = False
                End With
                ' DB_Trendline14 is checked for "NA" markers, and each statistic found is removed.
                ' Deletion runs from the rightmost column to the leftmost so that each earlier
                ' deletion leaves the remaining target letters unchanged; e.g. with both NAMVF and
                ' NACount, G goes first and then B, whereas deleting B first would move MVF to F.
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then

                    ' Contains is a substring test, so each marker can appear anywhere in
                    ' DB_Trendline14 and any combination of columns may be removed.
                    If DB_Trendline14.Contains("NAMVF") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                    End If
                    If DB_Trendline14.Contains("NAMaximum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                    End If
                    If DB_Trendline14.Contains("NAMinimum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                    End If
                    If DB_Trendline14.Contains("NAAverage") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()
                    End If
                    If DB_Trendline14.Contains("NASum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If DB_Trendline14.Contains("NACount") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If

                ElseIf gReGroupBy <> "" Then
                    ' The regroup layout is one column further right, so MVF is H and Count is C,
                    ' again deleted right to left.
                    If DB_Trendline14.Contains("NAMVF") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
                    End If
                    If DB_Trendline14.Contains("NAMaximum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete()
                    End If
                    If DB_Trendline14.Contains("NAMinimum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
                    End If
                    If DB_Trendline14.Contains("NAAverage") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                    End If
                    If DB_Trendline14.Contains("NASum") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()
                    End If
                    If DB_Trendline14.Contains("NACount") Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                ' The #DIV/0! replacement runs only when msoffice is exactly
                ' "Excel.Application.14"; otherwise MVF cells with a zero minimum keep the error.
                If msoffice = "Excel.Application.14" Then
                    If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                        Globals.ThisAddIn.Application.Columns("B:G").Select()
                        ' The whole statistic column span B:G is searched with a part match, even
                        ' though MVF is the only column that divides.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ElseIf gReGroupBy <> "" Then
                        Globals.ThisAddIn.Application.Columns("C:H").Select()
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                End If
            Catch ex As Exception

            End Try
            ' Autofit runs last so widths reflect the final columns after any deletions, and
            ' alerts and screen updating are restored only if execution reaches this point.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Sub
    End Class
