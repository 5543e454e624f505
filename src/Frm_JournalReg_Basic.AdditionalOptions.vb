' Adds per-row statistics to the active Excel worksheet through the add-in's Excel application,
' then optionally filters it and trims the result. A header row and six statistic columns are
' inserted ahead of the data and filled with COUNT, SUM, AVERAGE, MIN, MAX and a (max−min)/min
' ratio over every column to their right; the formulas are then turned into plain values. Shared
' values gReGroupBy and DB_Trendline21 decide whether one or two leading columns precede the
' statistics, and the formula, filter, deletion and error steps each test them again so the column
' letters line up. DB_Trendline10 and DB_Trendline11 then control replacing the sheet with a copy
' that keeps only rows whose Count is above a threshold. DB_Trendline14 controls which statistic
' columns are dropped, and msoffice controls whether division errors are turned into 0. Alerts and
' screen updating are off throughout and are switched back on at the end, or early if the formula
' step fails.
Imports Microsoft.Office.Interop
Imports OfficeOpenXml
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class Frm_JournalReg_Basic
    Inherits Form

    ''' <summary>
    ''' Works only on whatever sheet is active and on the current selection, so each step selects
    ''' its target range before acting on Selection or ActiveCell.
    ''' </summary>
    Private Sub AdditionalOptions()
        ' Alerts stay off so inserts and the later sheet and column deletions run without prompts,
        ' and screen updating stays off during the many Select calls; both are restored on the
        ' final lines and in the formula step's failure path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try


            ' The width is set before the insertions below, so it travels with the original column
            ' B's contents as they shift right; the Autofit at the end resizes the columns again.
            ' A failure here is ignored.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20.0

        Catch ex As Exception

        End Try

        ' Together with the next line, this puts one blank row above row 1 and pushes the data
        ' down, so row 1 can hold headers and data starts at row 2.
        Globals.ThisAddIn.Application.Rows("1:1").Select()

        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


        Try



            ' An empty gReGroupBy or a "Summary" DB_Trendline21 means one leading label column
            ' (A); otherwise A holds the group and B the label, so every range in the other branch
            ' sits one column further right.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Each of the six inserts at the still-selected column B pushes the previous blank
                ' column and the data right, so B:G end up empty and the old column B starts at H.
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The label column is headed with DB_Trendline5, and B1:G1 get the statistic names
                ' in the order the formulas fill them.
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

                ' Selecting A1:G1 last leaves the header row as the selection that the formatting
                ' blocks after this Try act on.
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
                Globals.ThisAddIn.Application.Columns("B:G").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Globals.ThisAddIn.Application.Range("A1:G1").Select()


            ElseIf gReGroupBy <> "" Then
                ' Six inserts at C keep A and B as leading columns and move the old column C to I.
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Brackets are stripped for the header text, and this rewrites the shared
                ' gReGroupBy itself, so later reads see the stripped value.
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
                Globals.ThisAddIn.Application.Range("A1:H1").Select()


            End If
        Catch ex As Exception

        End Try

        ' These three blocks format whatever is selected, which after either branch is the header
        ' row (A1:G1 or A1:H1); if that Try failed partway, they act on the last selection made.
        With Globals.ThisAddIn.Application.Selection.Font
            .Bold = True
        End With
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

        Dim lastrow As Integer
        lastrow = 0

        Try
            ' The used range's row count serves as the last row because the header in A1 makes the
            ' used range start at row 1.
            lastrow = (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' From B (column 2), RC[6] is H and RC[16382] is column 16384, the sheet's last
                ' column, so each row is counted from H to the right edge; the formulas down to F
                ' keep both offsets pointing at H through 16384 as their own column moves right.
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
                ' MVF is (Maximum − Minimum) / Minimum from F and E; for example, min 4 and max 10
                ' give (10−4)/4 = 1.5, and a minimum of 0 gives #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                Globals.ThisAddIn.Application.Range("B2:G2").Select()

                ' AutoFill copies the relative R1C1 formulas down to lastrow, so each row's
                ' statistics read only that row.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & lastrow & ""))
                Globals.ThisAddIn.Application.Range("B2:G" & lastrow & "").Select()
                Try
                    ' Copying the block and pasting it as values over itself turns the formulas
                    ' into constants, so the later column deletions, filtered copy and sheet
                    ' deletion leave no formulas pointing at moved or removed cells. If this
                    ' fails, it is ignored and the formulas stay live.
                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                Try

                    ' Average is shown as a whole number and MVF with two decimals, overriding the
                    ' whole-number format given to all statistic columns earlier.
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

                ' Same fill-down and convert-to-values sequence as the ungrouped branch, shifted
                ' one column right.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & lastrow & ""))
                Globals.ThisAddIn.Application.Range("C2:H" & lastrow & "").Select()

                Try

                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Try

                    ' Average (E) as a whole number and MVF (H) with two decimals in the grouped
                    ' layout.
                    Globals.ThisAddIn.Application.Columns("E:E").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                    Globals.ThisAddIn.Application.Columns("H:H").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()


                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            ' Any failure in the formula block restores alerts and screen updating and leaves, so
            ' filtering, column removal and error replacement never run on a half-built sheet.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try



        'make filter here

        Try

            ' Filtering and the sheet swap run only when DB_Trendline10 equals "Occurence"
            ' exactly; otherwise the sheet keeps every row.
            If DB_Trendline10 = "Occurence" Then


                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then

                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A:F is column B, the Count column; the criterion is ">" plus the
                    ' trimmed DB_Trendline11, so " 5 " gives ">5" and keeps rows with more than
                    ' five numeric cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & lastrow & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Range("A1").Select()

                    ' Only visible cells of the used range are copied: the header row, the rows
                    ' that passed the filter, and every data column, since the used range reaches
                    ' beyond F.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Dim baseName2, getElse2, getFirstText, getLastPart As String

                    baseName2 = Globals.ThisAddIn.Application.ActiveSheet.Name
                    getFirstText = baseName2.Replace("$", "")
                    getLastPart = "_EC"
                    getFirstText = (getFirstText + getLastPart)
                    ' The new sheet needs a temporary name from ListOfSheetNames, built from the
                    ' sheet name without "$" plus "_EC", because it cannot take baseName2 while
                    ' the original sheet still exists.
                    getElse2 = GlobalVariable1.ListOfSheetNames(getFirstText)


                    'Paste with formulas values & number formats
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    ' The sheet just added after the active one becomes active, so the paste lands
                    ' in it starting at A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = getElse2
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The original is deleted with alerts off so Excel's confirmation does not
                    ' block. The copy is then reactivated and renamed to baseName2, so the
                    ' filtered sheet takes the source sheet's place and name.
                    Globals.ThisAddIn.Application.Sheets(baseName2).Delete()
                    Globals.ThisAddIn.Application.Sheets(getElse2).Activate()

                    Globals.ThisAddIn.Application.ActiveSheet.Name = baseName2

                ElseIf gReGroupBy <> "" Then

                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' In the grouped layout Count is in C, so it is field 3 of A:G; the copy,
                    ' temporary name and swap that follow match the ungrouped branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & lastrow & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Dim baseName2, getElse2, getFirstText, getLastPart As String

                    baseName2 = Globals.ThisAddIn.Application.ActiveSheet.Name
                    getFirstText = baseName2.Replace("$", "")
                    getLastPart = "_EC"
                    getFirstText = (getFirstText + getLastPart)
                    getElse2 = GlobalVariable1.ListOfSheetNames(getFirstText)


                    'Paste with formulas values & number formats
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = getElse2
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(baseName2).Delete()
                    Globals.ThisAddIn.Application.Sheets(getElse2).Activate()

                    ' After this, the filtered copy is the active sheet, so the column deletions
                    ' and error replacement below work on it rather than on the deleted original.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = baseName2

                End If
            End If
        Catch ex As Exception

        End Try

        ' Failures in the filter block above are swallowed, so this step runs on whichever sheet
        ' is active, filtered or not.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Columns are deleted right to left, MVF first and Count last, so each deletion
                ' shifts only columns already checked. For example, with NASum and NAMaximum, F
                ' goes before C. Deleting C first would move Maximum into E and MVF into F, so the
                ' F deletion would remove MVF instead. Contains is a substring test, so
                ' DB_Trendline14 can carry several flags in one string.
                If DB_Trendline14.Contains("NAMVF") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
                If DB_Trendline14.Contains("NAMaximum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
                End If
                If DB_Trendline14.Contains("NAMinimum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                End If
                If DB_Trendline14.Contains("NAAverage") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete
                End If
                If DB_Trendline14.Contains("NASum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                End If
                If DB_Trendline14.Contains("NACount") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                End If

            ElseIf gReGroupBy <> "" Then
                ' Same right-to-left order for the grouped layout, where the statistics occupy
                ' C:H.
                If DB_Trendline14.Contains("NAMVF") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                End If
                If DB_Trendline14.Contains("NAMaximum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                End If
                If DB_Trendline14.Contains("NAMinimum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
                End If
                If DB_Trendline14.Contains("NAAverage") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                End If

                If DB_Trendline14.Contains("NASum") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete
                End If
                If DB_Trendline14.Contains("NACount") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            ' Only when msoffice is exactly "Excel.Application.14" is the "#DIV/0!" left by a zero
            ' Minimum replaced with 0 in the statistic columns, matching on partial cell content.
            If (msoffice = "Excel.Application.14") Then

                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If

            End If
        Catch ex As Exception
        End Try


        ' Reached even when the filter, deletion or replacement steps fail, because their
        ' exceptions are swallowed; it sizes all columns to their content and leaves A1 selected
        ' before alerts and screen updating come back on.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub

End Class
