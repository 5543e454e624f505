' Adds a block of per-row statistics to the active worksheet of the Excel host, driven by shared
' settings such as gReGroupBy, DB_Trendline5, DB_Trendline10, DB_Trendline11, DB_Trendline14 and
' DB_Trendline21. AdditionalOptions inserts a header row and six statistic columns, then writes
' COUNT, SUM, AVERAGE, MIN, MAX and a spread ratio for each data row and freezes them as values.
' It can then keep only rows whose count exceeds a threshold, by pasting the filtered rows onto a
' new sheet that takes over the original sheet's name. It also removes statistic columns marked as
' not wanted. Most steps act on the application's Selection or ActiveSheet, so each step depends
' on what the step before it selected or activated, and alerts and screen updating stay off until
' the end.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
'for Version 1
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form


    ''only For Column Ology Additional Rows For Summary and Audit Options
    Private Sub AdditionalOptions()

        ' Alerts are suppressed so the later sheet deletion and column deletions run without
        ' confirmation prompts; both settings are switched back on only in the last lines of the
        ' method.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False 'Faster macro

        'Additional columns for the summary and audit totals
        Try
            ' The width is applied before any columns are inserted, so it goes with whichever
            ' column is B at this moment; any error here is swallowed so the layout work still
            ' runs.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20 'Set the column width to 20

        Catch ex As Exception

        End Try


        ' Inserting a blank row at row 1 pushes all existing content down one row and frees row 1
        ' for the new headers, which is why the statistic formulas below start in row 2.
        Globals.ThisAddIn.Application.Rows("1:1").Select() 'Select First Row to add Row
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        ' The layout depends on the mode. With no group-by column, or when DB_Trendline21 is
        ' "Summary", column A keeps its content and the six statistics go in B:G. Otherwise A
        ' holds the group-by column, B keeps the DB_Trendline5 column and the statistics go in
        ' C:H. The same test is repeated in every later section so the column letters stay
        ' consistent.
        Try
            'For Summary or Columnology Summary and None Column
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Each Insert at the selected column B pushes what was there one column right
                ' while the selection stays on B, so six calls open six empty columns B:G and move
                ' the former column B to H.
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                ' The row 1 headers are written in the same order the formulas below fill the
                ' columns: A gets the DB_Trendline5 label and B:G get the statistic names.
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

                ' Format "0" is set on all of B:G before the formulas exist. Column A is left
                ' untouched. The header row is then reselected so the bold, alignment and fill
                ' steps after this Try format only the header cells.
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
                Globals.ThisAddIn.Application.Columns("B:G").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
            ElseIf gReGroupBy <> "" Then
                ' Inserting at C leaves columns A and B in place, opens six empty columns C:H and
                ' moves the former column C to I.
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The brackets are stripped from gReGroupBy itself, so every later read of the
                ' variable sees the bare name; for example "[Region]" becomes "Region" in A1.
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
        ' These formats apply to whatever is selected. On the normal path that is the header row,
        ' A1:G1 or A1:H1, but if the block above failed partway the selection may be a different
        ' range.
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

        ' The header cells get an interior fill with Color 65535; TintAndShade 0 keeps that colour
        ' without lightening or darkening.
        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = Excel.Constants.xlBoth
            .PatternColorIndex = Excel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With

        Dim LastRow As Integer = 0
        'Additional Rows For Summary and Audit Options
        Try
            ' UsedRange.Rows.Count is a row count, but it is used as the last row number in ranges
            ' such as "B2:G" & LastRow. The two agree only while the used range begins in row 1,
            ' which the headers written there provide.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count 'Row Data

            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' The R1C1 offsets make every statistic in the row read the same block. From B,
                ' RC[6] is column H and RC[16382] is column 16384, the last column of a sheet; C
                ' uses 5 and 16381, D uses 4 and 16380, and so on. Each one therefore covers H
                ' through the final column, which is everything to the right of the six inserted
                ' columns.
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
                ' MVF is (Maximum − Minimum) / Minimum, taken from the two cells to its left. For
                ' example, a minimum of 4 and a maximum of 10 give (10 − 4) / 4 = 1.5, while a
                ' minimum of 0 yields #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"



                Globals.ThisAddIn.Application.Range("B2:G2").Select()

                Try
                    ' AutoFill copies the row 2 formulas down to LastRow. Because they use
                    ' relative R1C1 references, each row's statistics read only that row. A
                    ' failure here is swallowed so the value-freezing step still runs.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & LastRow & ""))
                Catch ex As Exception

                End Try


                ' Copying the block and pasting values over itself replaces the formulas with
                ' their results. Without this, the later column deletions would leave MVF pointing
                ' at removed cells, and the filtered copy would carry live formulas onto the new
                ' sheet.
                Globals.ThisAddIn.Application.Range("B2:G" & LastRow & "").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone _
                                                                         , SkipBlanks:=False, Transpose:=False)
                    ' This ends the copy mode left by the Copy above before other cells are
                    ' selected.
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.Range("A1").Select()

                Try
                    ' Average is shown as a whole number and MVF with two decimals, overriding the
                    ' "0" format given to the whole block earlier; only the display changes, not
                    ' the stored values.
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
                ' MVF in H is (G − F) / F, that is (Maximum − Minimum) / Minimum, with the same
                ' divide-by-zero result when Minimum is 0.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                Globals.ThisAddIn.Application.Range("C2:H2").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & LastRow & ""))
                Catch ex As Exception

                End Try

                ' The values are frozen just as in the summary layout, so later deletions and the
                ' sheet copy act on plain numbers.
                Globals.ThisAddIn.Application.Range("C2:H" & LastRow & "").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Try
                    ' In this layout Average is column E and MVF is column H, one column right of
                    ' the summary layout.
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

        'Filtered for Individual Summary and Extract Criteria Excel Access
        Try

            ' The occurrence filter runs only when DB_Trendline10 is exactly "Occurence";
            ' otherwise the sheet keeps all of its rows.
            If DB_Trendline10 = "Occurence" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then

                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A1:F{LastRow} is column B, the Count column. The criterion is
                    ' built as text, so DB_Trendline11 " 3 " gives ">3" and only rows whose count
                    ' is above 3 stay visible, with row 1 kept as the filter's header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & LastRow & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()

                    ' Copying only the visible cells of the used range carries the header and the
                    ' rows that passed the filter, including every data column beyond F.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The temporary name is the current name with "$" removed plus "_EC", so
                    ' "Sales" gives "Sales_EC". That name is passed through ListOfSheetNames, and
                    ' its result becomes the new sheet's name.
                    Dim CountNewSheetname As String = sheetname.Replace("$", "")
                    CountNewSheetname = CountNewSheetname & "_EC"
                    CountNewSheetname = ListOfSheetNames(CountNewSheetname)
                    ' The new sheet is added after the active sheet and becomes active, so the
                    ' Paste and rename that follow apply to it.
                    Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = CountNewSheetname

                    Globals.ThisAddIn.Application.CutCopyMode = False
                    'Color
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit

                    ' Alerts are turned off again just before Delete so Excel does not ask for
                    ' confirmation before removing the source sheet.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Deleting the source and renaming the copy back to sheetname lets the
                    ' filtered copy replace the original under its old name, so "Sales_EC" becomes
                    ' "Sales" again. The remaining steps reach that sheet through ActiveSheet.
                    Globals.ThisAddIn.Application.Sheets(sheetname).Delete()
                    Globals.ThisAddIn.Application.Sheets(CountNewSheetname).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname

                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 3 of A1:G{LastRow} is column C, which is the Count column in the
                    ' group-by layout; the rest of this branch repeats the summary branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & LastRow & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim CountNewSheetname As String = sheetname.Replace("$", "")
                    CountNewSheetname = CountNewSheetname & "_EC"
                    CountNewSheetname = ListOfSheetNames(CountNewSheetname)
                    Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = CountNewSheetname

                    Globals.ThisAddIn.Application.CutCopyMode = False
                    'Color
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(sheetname).Delete()
                    Globals.ThisAddIn.Application.Sheets(CountNewSheetname).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                End If

            End If
        Catch ex As Exception

        End Try

        'Filtered for DB CRITERIA Summary and Extract Criteria Excel Access
        Try
            ' Alerts and screen updating are set off again because the filter branch above may
            ' have changed the active sheet and settings.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                'Delete not Selected in Summary Header with respect to database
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
                ' The same right-to-left order is used for the group-by layout, where each
                ' statistic sits one column further right in C:H.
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

        'Change Datatype of Columns when Excel 2010
        Try
            ' This runs only when msoffice equals "Excel.Application.14". It then replaces
            ' "#DIV/0!" with "0" in the fixed statistic range, B:G or C:H. That range is used as
            ' written, whatever columns were deleted above.
            If msoffice = "Excel.Application.14" Then


                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select() 'Count, Sum and Average
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select() 'Count, Sum and Average
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If
            End If
        Catch ex As Exception

        End Try

        ' The final AutoFit sizes every column of the active sheet, which after a filtered copy is
        ' the replacement sheet, and then the selection returns to A1.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' Alerts and screen updating are turned back on here, undoing the settings made at the
        ' start; this is their only restore point in the method.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
