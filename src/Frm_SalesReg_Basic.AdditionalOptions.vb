' Reshapes the active worksheet into a statistics report through Excel interop. It inserts a
' header row and a block of six statistic columns (Count, Sum, Average, Minimum, Maximum, MVF)
' ahead of the data, fills them with row-wise formulas and freezes the results as values. Two
' layouts run side by side: when gReGroupBy is empty or DB_Trendline21 is "Summary" the block sits
' in B:G after one label column; otherwise it sits in C:H after the group column in A and the
' label in B, and each later stage repeats that same test to pick its column letters. Optional
' stages follow in a fixed order: filtering by Count into a replacement sheet when DB_Trendline10
' is "Occurence", deleting statistic columns named in DB_Trendline14, and replacing #DIV/0! when
' msoffice matches one version string. Most stages sit in their own empty Catch, so a failure
' skips the rest of that stage and the later stages still run.
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on the active sheet and the current selection. The formulas below read from the
    ''' column just after the inserted block to the last column of the grid, so the numeric data is
    ''' expected to start in column B, or in column C for the grouped layout.
    ''' </summary>
    Private Sub AdditionalOptions()
        'insert the row for the header
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' Wrapped in its own Try so a failure setting the width does not stop the header row
            ' insertion that follows.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
        Catch ex As Exception

        End Try
        ' A new empty row 1 is inserted above the existing data, pushing every record down by one;
        ' row 1 then takes the headers and the data starts at row 2, which the row-2 formulas
        ' below rely on.
        Globals.ThisAddIn.Application.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        'Include Factors in VF
        Try

            ' Summary layout: six blank columns go in at B, so the original column B and
            ' everything to its right move six places to H onward, leaving A as the only label
            ' column before the statistic block B:G.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                ' Each Insert on the still-selected column B adds one more empty column; six calls
                ' make room for the six statistic headers.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Column A keeps its original content, so its header is taken from DB_Trendline5.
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
                ' Format "0" hides decimals across the whole statistic block; Average and MVF get
                ' their own formats after the values are filled in.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                ' The bold, alignment and fill below apply to whatever is selected, so reselecting
                ' here makes them land on the header cells A1:G1.
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
            ElseIf gReGroupBy <> "" Then

                'Get Group Header
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Square brackets are stripped before the value becomes the header, for example
                ' "[Region]" becomes "Region"; the result is written back into gReGroupBy itself
                ' rather than into a local copy.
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
                ' As in the summary layout, this final selection decides where the header
                ' formatting below lands, here on the eight header cells A1:H1.
                Globals.ThisAddIn.Application.Range("A1:H1").Select()


            End If

        Catch ex As Exception

        End Try

        ' If the Try above failed part way, the selection may not be the header row, and this
        ' formatting lands on whatever was selected last.
        With Globals.ThisAddIn.Application.Selection.Font
            .Bold = True
        End With
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With

        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            ' Color is red + green*256 + blue*65536, so 65535 means full red and full green with
            ' no blue, a yellow fill for the header cells.
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With

        Dim dblRow As Integer = 0

        Try
            ' UsedRange.Rows.Count includes the new header row, so a sheet with 10 records gives
            ' 11 and the statistics cover rows 2 to 11. The count is used as the last row number,
            ' which holds while the used range starts at row 1.
            dblRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then


                Globals.ThisAddIn.Application.Range("B2").Select()
                ' The reference starts six columns right of B, at H where the original data now
                ' begins, and the end offset 16382 reaches column 16384, the last column of the
                ' grid. The offsets shrink by one per column (C uses 5 and 16381, D uses 4 and
                ' 16380), so all five aggregates cover the same span from H to the last column.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=COUNT(RC[6]:RC[16382])"
                Globals.ThisAddIn.Application.Range("C2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=SUM(RC[5]:RC[16381])"
                Globals.ThisAddIn.Application.Range("D2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=AVERAGE(RC[4]:RC[16380])"
                Globals.ThisAddIn.Application.Range("E2").Select()
                ' MIN and MAX over a row with no numbers return 0, while AVERAGE on such a row
                ' returns #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MIN(RC[3]:RC[16379])"
                Globals.ThisAddIn.Application.Range("F2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=MAX(RC[2]:RC[16378])"
                Globals.ThisAddIn.Application.Range("G2").Select()
                ' MVF is (Maximum - Minimum) / Minimum, read from F and E. For Minimum 4 and
                ' Maximum 10 it gives (10 - 4) / 4 = 1.5, and a Minimum of 0 yields #DIV/0!, the
                ' value the version-specific Replace near the end targets.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                'autofill
                Globals.ThisAddIn.Application.Range("B2:G2").Select()
                ' With a single record dblRow is 2 and row 2 already holds the formulas, so
                ' AutoFill is skipped; otherwise it copies the relative formulas down so each row
                ' aggregates its own values.
                If dblRow > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & dblRow & ""))
                End If
                Globals.ThisAddIn.Application.Range("B2:G" & dblRow & "").Select()
                Try
                    ' Copy followed by paste-as-values replaces the formulas with their results in
                    ' place. This keeps the numbers fixed when columns are deleted later; with
                    ' live formulas, deleting the Maximum column would turn MVF into a #REF!
                    ' error.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone _
                  , SkipBlanks:=False, Transpose:=False)
                    ' Clearing CutCopyMode removes the copy marquee left by the Copy above.
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.Range("A1").Select()

                Try

                    ' Average is shown as a whole number and MVF with two decimals, so 3.456
                    ' displays as 3 and 1.5 as 1.50; the stored values keep full precision.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex As Exception

                End Try


            ElseIf gReGroupBy <> "" Then
                Globals.ThisAddIn.Application.Range("C2").Select()
                ' These are the same aggregates moved one column right. From C the offset 6
                ' reaches I, where the original column C now sits, and 16381 again ends at column
                ' 16384.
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
                ' MVF here is (G - F) / F, that is (Maximum - Minimum) / Minimum, with the same
                ' division-by-zero result when Minimum is 0.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("C2:H2").Select()
                ' The single-record rule from the summary layout applies here too: AutoFill runs
                ' only when dblRow exceeds 2.
                If dblRow > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & dblRow & ""))
                End If
                Globals.ThisAddIn.Application.Range("C2:H" & dblRow & "").Select()
                Try
                    ' The formulas are frozen to values for the same reason as in the summary
                    ' layout, before any statistic column can be deleted.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone _
                  , SkipBlanks:=False, Transpose:=False)

                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                Try
                    ' Average now sits in E and MVF in H because of the extra group column.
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


        'VF OCCURENCE
        Try

            ' Occurence stage: hides rows whose Count is not above the threshold in
            ' DB_Trendline11, copies what remains into a new sheet and puts that sheet in place of
            ' the original under the same name.
            If DB_Trendline10 = "Occurence" Then

                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A1:F is column B, the Count column, and the criterion is ">" plus
                    ' the trimmed threshold, so a threshold of " 3 " keeps rows with Count 4 or
                    ' more visible. Row 1 acts as the filter header, so it is never hidden.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & dblRow & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Only the visible cells of the used range are copied, so the filtered-out
                    ' rows are left out of the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
                    ' SS holds the original sheet name so that sheet can be deleted afterwards and
                    ' its name reused.
                    Dim SS As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim TitlePerSheet As String = SS.Replace("$", "")
                    TitlePerSheet = TitlePerSheet + "_EC"
                    ' The candidate name is the original name without "$" plus "_EC", passed
                    ' through ListOfSheetNames before use. The new sheet carries it only until the
                    ' original name is restored at the end of this branch.
                    TitlePerSheet = ListOfSheetNames(TitlePerSheet)
                    ' Adding a sheet makes it the active sheet, so the Paste and the renaming that
                    ' follow act on the new sheet.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = TitlePerSheet
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    'delete the summary sheet current to avoid unnecessary sheet
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With alerts off, the original sheet is deleted without a prompt. Only after
                    ' that can the new sheet take the name SS, because two sheets in a workbook
                    ' cannot share a name.
                    Globals.ThisAddIn.Application.Sheets(SS).Delete()
                    Globals.ThisAddIn.Application.Sheets(TitlePerSheet).Activate()

                    Globals.ThisAddIn.Application.ActiveSheet.Name = SS

                ElseIf gReGroupBy <> "" Then

                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Grouped layout: Count is in column C, so the filter uses field 3 over A1:G;
                    ' the rest of the copy-and-replace sequence matches the summary branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & dblRow & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11), Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim SS As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim TitlePerSheet As String = SS.Replace("$", "")
                    TitlePerSheet = TitlePerSheet + "_EC"
                    TitlePerSheet = ListOfSheetNames(TitlePerSheet)
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = TitlePerSheet
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    'delete the summary sheet current to avoid unnecessary sheet
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(SS).Delete()
                    Globals.ThisAddIn.Application.Sheets(TitlePerSheet).Activate()

                    Globals.ThisAddIn.Application.ActiveSheet.Name = SS
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Statistic columns named in DB_Trendline14 are removed. Each test is a substring
            ' match, so one string can name several columns, for example one containing both
            ' "NASum" and "NACount".
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then

                ' Deletions run from the rightmost column leftward so each letter still points at
                ' its original column. With Sum and Count both removed, C goes first and then B;
                ' deleting B first would shift Sum into B, and the later delete of C would remove
                ' Average instead.
                If DB_Trendline14.Contains("NAMVF") Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' When the Occurence stage ran, ActiveSheet here is the replacement sheet,
                    ' whose pasted columns keep the same layout.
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

                ' The grouped layout uses the same right-to-left order, each letter one column
                ' further right because of the group column in A.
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
            ' Runs only when msoffice equals "Excel.Application.14". It replaces #DIV/0! with 0
            ' across the statistic columns, which covers the Average of a row with no numbers and
            ' the MVF of a row whose Minimum is 0.
            If msoffice = "Excel.Application.14" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)

                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                      ReplaceFormat:=False)

                End If
            End If
        Catch ex As Exception

        End Try


        ' Autofit runs last so the widths match the final columns and the pasted values.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

        Globals.ThisAddIn.Application.Range("A1").Select()

        ' These lines sit outside every Try, so alerts and screen updating come back on even after
        ' a stage that failed inside its own Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub


End Class
