' Turns the active worksheet into a statistics table inside Excel: it adds a header row, inserts
' six columns of per-row statistics, converts their formulas to plain values, and styles the
' header. When DB_Trendline10 is "Occurence", it keeps only rows whose count exceeds
' DB_Trendline11, and those rows replace the original sheet under its old name. Columns whose flag
' appears in DB_Trendline14 are then removed, and under one msoffice value "#DIV/0!" text is
' replaced with 0. Every step works on the active sheet and the current selection, so the order of
' Select calls decides which cells each statement touches.
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO.File
Imports WINCER_PF.ToolClass
Imports System.Data
Imports Newtonsoft.Json
Imports WINCER_GRD
Imports System.Net.Mail


Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub AdditionalOptions()
        'Insert New rows For additional information
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' The width is set before any columns are inserted, so in the summary layout this
            ' 20-wide column moves to H once six columns go in at B; the Autofit at the end
            ' resizes every column anyway.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.Rows("1:1").Select()
        ' Pushes the existing content down one row, so row 1 is free for the headers written below
        ' and the first data row becomes row 2.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Try
            ' In VB a Nothing string compares equal to "", so an unset gReGroupBy also takes this
            ' single-key layout; "Summary" in DB_Trendline21 forces it even when a grouping column
            ' is set.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                ' Inserting six times at B shifts the original column B and everything after it to
                ' H onward, leaving B:G empty for the statistics.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = DB_Trendline5
                Globals.ThisAddIn.Application.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sum"
                Globals.ThisAddIn.Application.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Average"
                Globals.ThisAddIn.Application.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Minimum"
                Globals.ThisAddIn.Application.Range("F1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Maximum"
                Globals.ThisAddIn.Application.Range("G1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MVF"
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
                Globals.ThisAddIn.Application.Columns("B:G").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                ' The selection left here, A1:G1, is the range the bold, alignment and fill below
                ' apply to.
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
            ElseIf gReGroupBy <> "" Then
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Stripping the brackets changes the shared gReGroupBy itself, so later readers
                ' also see the bare name; "[Region]" becomes "Region".
                gReGroupBy = gReGroupBy.Replace("[", "")
                gReGroupBy = gReGroupBy.Replace("]", "")
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = gReGroupBy
                Globals.ThisAddIn.Application.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = DB_Trendline5
                Globals.ThisAddIn.Application.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Sum"
                Globals.ThisAddIn.Application.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Average"
                Globals.ThisAddIn.Application.Range("F1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Minimum"
                Globals.ThisAddIn.Application.Range("G1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Maximum"
                Globals.ThisAddIn.Application.Range("H1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MVF"
                Globals.ThisAddIn.Application.Range("A1:H1").Select()
                Globals.ThisAddIn.Application.Columns("C:H").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                ' The selection left here, A1:H1, is what the header formatting below styles; if
                ' the Try failed earlier, the formatting applies to whatever was last selected.
                Globals.ThisAddIn.Application.Range("A1:H1").Select()
            End If
        Catch ex As Exception
        End Try
        ' Header styling: bold, centred, no wrap or merge.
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
        ' A Color of 65535 in Excel's BGR encoding is yellow, so the header cells get a solid
        ' yellow fill.
        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = Excel.Constants.xlBoth
            .PatternColorIndex = Excel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With
        Dim emptyCount As Integer = 0
        Try
            ' Taken after the header row was added, this row count is used as the last row for
            ' AutoFill, the copy and the filter ranges; that holds when the used range starts at
            ' row 1.
            emptyCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' Relative offsets start each range at the first data column and end it at the
                ' sheet's last column. From B (column 2), RC[6] is H and RC[16382] is column
                ' 16384, so each row's statistics cover everything to its right.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[6]:RC[16382])"
                Globals.ThisAddIn.Application.Range("C2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[5]:RC[16381])"
                Globals.ThisAddIn.Application.Range("D2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[4]:RC[16380])"
                Globals.ThisAddIn.Application.Range("E2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[3]:RC[16379])"
                Globals.ThisAddIn.Application.Range("F2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[2]:RC[16378])"
                Globals.ThisAddIn.Application.Range("G2").Select()
                ' (Maximum − Minimum) / Minimum, taken from the two cells to the left. With min 4
                ' and max 10 it gives (10−4)/4 = 1.5, shown as 1.50 by the format set below. A
                ' minimum of 0 yields #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("B2:G2").Select()
                ' Copies the six row-2 formulas down to the last row; their relative references
                ' re-anchor on each row.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & emptyCount & ""))
                Globals.ThisAddIn.Application.Range("B2:G" & emptyCount & "").Select()
                Try
                    ' Pasting values over the same cells replaces the formulas with their results.
                    ' The later column deletions and the sheet copy therefore carry numbers, not
                    ' formulas whose relative ranges would shift.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
                    , Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Try
                    ' The whole B:G block was set to "0" earlier; this re-applies "0" to Average
                    ' so fractions show rounded, and gives MVF two decimals.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex As Exception
                End Try
            ElseIf gReGroupBy <> "" Then
                Globals.ThisAddIn.Application.Range("C2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[6]:RC[16381])"
                Globals.ThisAddIn.Application.Range("D2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[5]:RC[16380])"
                Globals.ThisAddIn.Application.Range("E2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[4]:RC[16379])"
                Globals.ThisAddIn.Application.Range("F2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[3]:RC[16378])"
                Globals.ThisAddIn.Application.Range("G2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[2]:RC[16377])"
                Globals.ThisAddIn.Application.Range("H2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("C2:H2").Select()
                ' If AutoFill raises here, the outer Catch skips the paste and formatting steps
                ' too, and the formulas stay live.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & emptyCount & ""))
                Globals.ThisAddIn.Application.Range("C2:H" & emptyCount & "").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
                    , Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Try
                    ' E is Average and H is MVF in this layout, so they get the same formats as D
                    ' and G in the summary layout.
                    Globals.ThisAddIn.Application.Columns("E:E").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.Columns("H:H").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
        Try
            ' The filter runs after the values paste, so it compares frozen counts.
            If DB_Trendline10 = "Occurence" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A:F is column B, the Count column. The criterion is ">" plus the
                    ' trimmed DB_Trendline11, so " 5 " gives ">5" and keeps only rows counted more
                    ' than five times; the header row stays visible.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & emptyCount & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' SpecialCells copies only the rows the filter left visible, so the hidden
                    ' rows are dropped from the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim newwbk As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The temporary name is the active sheet's name with "$" removed and "_EC"
                    ' appended, so "Data$" becomes "Data_EC"; it then passes through
                    ' ListOfSheetNames, whose result is the name used.
                    Dim newwbk1 As String = newwbk.Replace("$", "")
                    newwbk1 = newwbk1 & "_EC"
                    newwbk1 = ListOfSheetNames(newwbk1)
                    ' Sheets.Add makes the new sheet active, which is why the Paste and the
                    ' renames that follow act on it.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = newwbk1
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With alerts off, the original sheet is deleted without a confirmation
                    ' prompt, and the filtered copy takes its name. Later steps therefore find the
                    ' statistics under the original sheet name.
                    Globals.ThisAddIn.Application.Sheets(newwbk).Delete
                    Globals.ThisAddIn.Application.Sheets(newwbk1).Activate
                    Globals.ThisAddIn.Application.ActiveSheet.Name = newwbk
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 3 of A:G is column C, the Count column in the grouped layout;
                    ' otherwise this repeats the summary branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & emptyCount & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim newwbk As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim newwbk1 As String = newwbk.Replace("$", "")
                    newwbk1 = newwbk1 & "_EC"
                    newwbk1 = ListOfSheetNames(newwbk1)
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = newwbk1
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(newwbk).Delete
                    Globals.ThisAddIn.Application.Sheets(newwbk1).Activate
                    Globals.ThisAddIn.Application.ActiveSheet.Name = newwbk
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' These deletions run after the optional sheet replacement, so they act on whichever
            ' sheet is now active.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Columns are checked right to left so that each deletion only shifts columns
                ' already handled. If NASum and NAMVF are both set, G goes first and then C;
                ' deleting C first would move MVF to F and delete Maximum instead.
                If DB_Trendline14.Contains("NAMVF") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Contains is a substring test, so the flags can appear anywhere in
                    ' DB_Trendline14 in any order; a Nothing DB_Trendline14 raises, and the Catch
                    ' leaves every column in place.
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
                ' Grouped layout: the same right-to-left order, with each statistic one column
                ' further right (MVF in H down to Count in C).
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
            ' The replacement runs only when msoffice equals exactly "Excel.Application.14"; for
            ' any other value, division errors stay in the cells.
            If msoffice = "Excel.Application.14" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    ' LookAt xlPart matches "#DIV/0!" anywhere in a cell's content within B:G;
                    ' these fixed letters are used even if columns were deleted above.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart,
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
            ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    ' Same replacement over C:H for the grouped layout.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart,
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
            ReplaceFormat:=False)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Autofit runs on whatever sheet is active, so after an "Occurence" run it sizes the
        ' filtered copy.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' Alerts and screen updating are restored here.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
