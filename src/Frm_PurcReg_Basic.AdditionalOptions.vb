' Turns the active worksheet into a per-row statistics table. It inserts a header row and six stat
' columns (Count, Sum, Average, Minimum, Maximum, MVF) in front of the numeric data, fills them
' with row formulas, freezes the results as values and styles the headers. Two layouts run through
' every section. When gReGroupBy is empty or DB_Trendline21 is "Summary", column A stays as the
' label and the stats fill B:G; otherwise A and B stay and the stats fill C:H, so each later step
' repeats the same column letters shifted by one. When DB_Trendline10 is "Occurence", the sheet is
' replaced by a copy that keeps only rows whose Count exceeds DB_Trendline11. After that, stat
' columns named in DB_Trendline14 are dropped and, for one msoffice value, #DIV/0! text becomes 0.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on the active sheet and on the current Selection, so the caller must activate the
    ''' target sheet first. Several steps read the selection left by the step before, so the order
    ''' of the sections matters. Each section has its own Try with an empty Catch, so a failure is
    ''' discarded and the next section still runs on the sheet as it was left.
    ''' </summary>
    Private Sub AdditionalOptions()
        ' Alerts and screen updating are switched back on only in the last two lines of this
        ' method.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' A failure here is ignored; the final Columns.Autofit sets every column width again
            ' anyway.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
        Catch ex As Exception

        End Try

        '============================================== TABLE CREATION ====================================================
        Globals.ThisAddIn.Application.Rows("1:1").Select()
        ' Pushes all existing content down one row so row 1 is free for the header cells written
        ' below.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        Try
            ' VB's Or evaluates both sides, and an unset gReGroupBy compares equal to "". The
            ' ElseIf below is therefore reached only with a non-empty gReGroupBy and
            ' DB_Trendline21 other than "Summary".
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                ' Six inserts at B push the original B onward six places right, so the old column
                ' B becomes H and columns B:G are left empty for the stats.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Column A keeps its data, and DB_Trendline5 becomes its header.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(DB_Trendline5)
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
                ' Leaves A1:G1 selected, and the bold, alignment and fill block after this Try
                ' formats exactly that selection.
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
                ' Strips the square brackets from the shared gReGroupBy itself, not from a copy,
                ' so every later test in this method sees the stripped value.
                gReGroupBy = gReGroupBy.Replace("[", "")
                gReGroupBy = gReGroupBy.Replace("]", "")

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(gReGroupBy)
                Globals.ThisAddIn.Application.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CStr(DB_Trendline5)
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
                ' Leaves the header row A1:H1 selected for the formatting block below.
                Globals.ThisAddIn.Application.Range("A1:H1").Select()
            End If
        Catch ex As Exception

        End Try


        ' Acts on whatever is selected when the table section ends; normally that is the header
        ' row from the branch above.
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


        '============================================== FORMULA CREATION ====================================================
        Dim lastcontent As Integer = 0
        Try
            ' Used as the last data row. This holds because the headers just written make the used
            ' range start at row 1. For example, headers plus 50 data rows give 51.
            lastcontent = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' R1C1 offsets relative to B (column 2): 2+6 = 8 is H, the first data column after
                ' the inserts, and 2+16382 = 16384 is the sheet's last column. Each stat therefore
                ' covers the whole row from H to the end, and every formula below uses the same
                ' pair of offsets shifted for its own column.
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
                ' MVF = (Maximum − Minimum) / Minimum. For example, Min 4 and Max 10 give (10 − 4)
                ' / 4 = 1.5. A Minimum of 0 gives #DIV/0!, which only the replace section near the
                ' end turns into 0.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                Globals.ThisAddIn.Application.Range("B2:G2").Select()

                Try
                    ' Copies the row-2 formulas down to lastcontent with their relative references
                    ' intact. If this fails, it is ignored and only row 2 holds results.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & lastcontent))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Range("B2:G" & lastcontent).Select()

                Try
                    ' Copy followed by paste-values over the same block turns the formulas into
                    ' constants. The later filter copy, column deletions and #DIV/0! replace
                    ' therefore work on fixed numbers.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    ' Clears the copy marquee so the clipboard range is not left active.
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()

                Try

                    ' Average keeps the whole-number format set on B:G, while MVF in G is widened
                    ' to two decimals because it is a ratio.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()

                Catch ex As Exception
                End Try


            ElseIf gReGroupBy <> "" Then
                Globals.ThisAddIn.Application.Range("C2").Select()
                ' Relative to C (column 3): 3+6 = 9 is I, the first data column in this layout,
                ' and 3+16381 = 16384 is the last column. The remaining formulas shift their
                ' offsets by one to match.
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
                ' Same MVF ratio as the summary layout, here (G − F) / F, with the same #DIV/0!
                ' result when the Minimum is 0.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                Globals.ThisAddIn.Application.Range("C2:H2").Select()

                Try
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & lastcontent))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Range("C2:H" & lastcontent).Select()

                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                Try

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

        '============================================== EXCEPTION HANDLING ====================================================
        Try
            ' The comparison is exact text, so only the spelling "Occurence" triggers the filter.
            If DB_Trendline10 = "Occurence" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A:F is column B, Count. Trim removes surrounding spaces, so a
                    ' DB_Trendline11 of " 5 " gives the criterion ">5" and keeps only rows with a
                    ' Count above 5.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & lastcontent & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Copies only the header and the rows still visible after the filter, so
                    ' hidden rows are left out of the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim loc_sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The "$" characters are removed before "_EC" is appended, and the result then
                    ' passes through GlobalVariable1.ListOfSheetNames before it is used as a sheet
                    ' name.
                    Dim final_sheetname As String = loc_sheetname.Replace("$", "")
                    final_sheetname = final_sheetname & "_EC"
                    final_sheetname = GlobalVariable1.ListOfSheetNames(final_sheetname)
                    ' The new sheet is added right after the current one and becomes active, so
                    ' Paste lands the filtered rows in its top-left cell.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet().name = final_sheetname
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet().Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    ' Alerts are switched off again right before the delete, so no confirmation
                    ' prompt stops the sheet removal.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Removes the original sheet and gives the filtered copy the original name
                    ' back. Later code that looks the sheet up by name still finds it, now holding
                    ' only the filtered rows.
                    Globals.ThisAddIn.Application.Sheets(loc_sheetname).Delete
                    Globals.ThisAddIn.Application.Sheets(final_sheetname).Activate
                    Globals.ThisAddIn.Application.ActiveSheet().Name = loc_sheetname

                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 3 of A:G is column C, which holds Count in the grouped layout; the
                    ' same threshold rule applies.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & lastcontent & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim loc_sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim final_sheetname As String = loc_sheetname.Replace("$", "")
                    final_sheetname = final_sheetname & "_EC"
                    final_sheetname = GlobalVariable1.ListOfSheetNames(final_sheetname)
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet().name = final_sheetname
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet().Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(loc_sheetname).Delete
                    Globals.ThisAddIn.Application.Sheets(final_sheetname).Activate
                    Globals.ThisAddIn.Application.ActiveSheet().Name = loc_sheetname
                End If
            End If
        Catch ex As Exception

        End Try
        '=====================================ADDITIONAL SAVING DATA=============================================='
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Columns are deleted from right to left because each delete shifts everything to
                ' its right one place left. Going from G down to B means every letter still points
                ' at its original stat. For example, with NAMVF and NACount, G goes first and B
                ' second; doing B first would make G point at the first data column. Contains
                ' matches substrings, so a DB_Trendline14 naming several stats removes all of
                ' them.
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
                ' Same right-to-left order, shifted one column for the grouped layout (H down to
                ' C).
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


        '============================================== REPLACE ACTIONS ====================================================
        Try
            ' Only when msoffice equals this exact string are #DIV/0! results, for example MVF
            ' rows with a Minimum of 0, rewritten as 0. They stay as errors for any other value.
            If msoffice = "Excel.Application.14" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    ' The column range is fixed at B:G and does not change with the deletions
                    ' above. xlPart replaces the text wherever it appears in a cell.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If

            End If


        Catch ex As Exception

        End Try

        ' Resizes every column to its final contents after the inserts, deletions and
        ' replacements.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
        '============================================== END DATA IN CELL ====================================================
        Globals.ThisAddIn.Application.Range("A1").Select()

        ' Restores the alert and screen-update settings turned off at the start.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
End Class
