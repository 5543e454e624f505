' Builds a statistics summary on the active worksheet of the Excel add-in. It inserts a header row
' and six statistic columns in front of the existing data, then writes row-wise Count, Sum,
' Average, Minimum, Maximum and MVF formulas across every column to the right. It replaces those
' formulas with their values. It can then filter rows by a count threshold into a replacement
' sheet, and it drops the statistics whose "NA" flags appear in DB_Trendline14. Every step reads
' shared globals (gReGroupBy, DB_Trendline5/10/11/14/21, msoffice), and the steps must run in this
' order because later ones address columns by letter.
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely through Selection and ActiveCell, so each Select call sets the target of the
    ''' statement after it. Most stages sit in their own Try with an empty Catch, so a failing stage
    ''' is skipped silently and the next stage still runs.
    ''' </summary>
    Private Sub AdditionalOptions()

        ' Alerts and screen updating stay off for the whole routine and are switched back on only
        ' at the very end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        Dim n As Integer

        ' A failure to set this width is ignored.
        Try
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
        Catch ex As Exception
        End Try

        ' The new top row receives the statistic headers, and all existing rows move down by one.
        Globals.ThisAddIn.Application.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        Try

            ' A DB_Trendline21 value of "Summary" forces the ungrouped layout even when a group-by
            ' column is set, so both the Summary and the blank group-by cases share this branch.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                '=======================


                Globals.ThisAddIn.Application.Columns("B:B").Select()
                ' Inserting six times at column B leaves B:G blank and pushes the original column
                ' B and everything after it to start at column H, which is where the formulas
                ' below begin reading.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Column A keeps its data, and its header becomes the DB_Trendline5 label.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = DB_Trendline5 ' "Payroll Account"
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


                'number format
                Globals.ThisAddIn.Application.Columns("B:G").Select()
                ' The "0" format shows whole numbers only; Average and MVF are reformatted after
                ' the values are pasted.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                Globals.ThisAddIn.Application.Range("A1:G1").Select()
                '==================
            ElseIf gReGroupBy <> "" Then

                ' In the grouped layout, columns A and B are kept as label columns, six columns
                ' are inserted at C, and the original data from column C onward moves to start at
                ' column I.
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The brackets are stripped from the global itself, so the cleaned name persists
                ' after this routine returns.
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

                ' The header range stays selected so that the bold, alignment and fill settings
                ' below apply to it.
                Globals.ThisAddIn.Application.Range("A1:H1").Select()

                Globals.ThisAddIn.Application.Columns("C:H").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                Globals.ThisAddIn.Application.Range("A1:H1").Select()
            End If
        Catch ex As Exception
        End Try

        '=====================================================

        '=======================
        With Globals.ThisAddIn.Application.Selection.Font
            ' These formatting blocks act on whatever is selected, normally A1:G1 or A1:H1 from
            ' the branch above; if that Try failed partway, they hit the last selection made
            ' instead.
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
            ' The fill colour is set as a numeric Excel colour value.
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With

        n = 0
        Try

            'INSERT FORMULA FOR COLLECTING INFO
            n = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' Each offset pair spans from column H to the sheet's last column, 16384. For
                ' example, COUNT in B (column 2) uses 2+6=8 and 2+16382=16384, and SUM in C uses
                ' 3+5 and 3+16381, so all five statistics cover the same data block.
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
                ' MVF is (Maximum - Minimum) / Minimum. For example, Min 4 and Max 10 give
                ' (10-4)/4 = 1.5, while a Min of 0 yields #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                'TOTAL
                Globals.ThisAddIn.Application.Range("B2:G2").Select()
                ' Formulas are extended only when there are rows below row 2. For example, n = 10
                ' fills B2:G10, and with n = 2 the single formula row is left as it is.
                If n > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & n & ""))
                End If

                Globals.ThisAddIn.Application.Range("B2:G" & n & "").Select()

                Try 'TAKES THE VALUES AND COPY
                    ' Pasting values over the same range replaces the formulas with fixed numbers,
                    ' so the later column deletions and the copy to a new sheet carry results
                    ' rather than live references.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone,
                                             SkipBlanks:=False, Transpose:=False)

                    ' Clears the copy marquee left by the Copy above.
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                'format
                Try

                    ' Average (D) is shown as a whole number and MVF (G) with two decimals.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"

                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex As Exception

                End Try
                '=====================================================================
            ElseIf gReGroupBy <> "" Then

                Globals.ThisAddIn.Application.Range("C2").Select()
                ' The offsets are one smaller than in the ungrouped case because the block starts
                ' one column further right. For example, COUNT in C (column 3) reads 3+6=9 (column
                ' I) through 3+16381=16384.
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
                ' This is the same MVF ratio as the ungrouped case, here (G - F) / F.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"

                'TOTAL
                Globals.ThisAddIn.Application.Range("C2:H2").Select()
                ' The same n > 2 rule applies, so n = 10 fills C2:H10.
                If n > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & n & ""))
                End If

                Globals.ThisAddIn.Application.Range("C2:H" & n & "").Select()


                ' Converts the grouped formulas to static values for the same reason as the
                ' ungrouped branch.
                Try 'take values only
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone,
                                             SkipBlanks:=False, Transpose:=False)

                    Globals.ThisAddIn.Application.Application.CutCopyMode = False

                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.Cells(1, 1).Select()


                Try
                    ' In the grouped layout, Average sits in E and MVF in H.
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

            ' The comparison is an exact string match against "Occurence".
            If DB_Trendline10 = "Occurence" Then

                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then

                    Globals.ThisAddIn.Application.Range("B1").Select()
                    ' AutoFilter on the selection turns filtering on for the header row before the
                    ' filter criterion is applied.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A1:F is the Count column B. The criterion is ">" followed by the
                    ' trimmed DB_Trendline11, so " 3 " becomes ">3" and keeps rows whose count
                    ' exceeds 3, while the header row always stays visible.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & n & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()

                    ' Only the rows left visible by the filter are copied, together with the
                    ' header.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Dim strActivesheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name()
                    ' The temporary name drops any "$" and adds "_EC", and ListOfSheetNames
                    ' supplies the name actually used.
                    Dim strActivesheetnew As String = strActivesheet.Replace("$", "")
                    strActivesheetnew &= "_EC"
                    strActivesheetnew = ListOfSheetNames(strActivesheetnew)

                    ' Add a new worksheet to the workbook.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strActivesheetnew
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The source sheet is deleted first so that its name is free; DisplayAlerts is
                    ' off so the delete runs without a confirmation prompt.
                    Globals.ThisAddIn.Application.Sheets(strActivesheet).Delete()
                    Globals.ThisAddIn.Application.Sheets(strActivesheetnew).Activate()
                    ' The filtered copy takes the source sheet's exact name, so the net effect is
                    ' that the sheet is replaced in place by its filtered rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strActivesheet

                ElseIf gReGroupBy <> "" Then

                    Globals.ThisAddIn.Application.Range("C1").Select() 'Occurence
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 3 of A1:G is the Count column C in the grouped layout; the threshold
                    ' works as in the ungrouped branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & n & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Dim strActivesheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name()
                    Dim strActivesheetnew As String = strActivesheet.Replace("$", "")
                    strActivesheetnew &= "_EC"
                    strActivesheetnew = ListOfSheetNames(strActivesheetnew)

                    ' Add a new worksheet to the workbook.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strActivesheetnew
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Sheets(strActivesheet).Delete()
                    Globals.ThisAddIn.Application.Sheets(strActivesheetnew).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strActivesheet

                End If
            End If
        Catch ex As Exception
        End Try

        '=============================================================
        Try

            ' These are set again in case an earlier stage changed them.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            'Remove the statistics that are not wanted
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' Columns are checked and deleted from right to left so that each deletion leaves
                ' the letters of the columns still to be checked unchanged. For example, with both
                ' NAMVF and NASum set, G is deleted first and then C; deleting C first would have
                ' moved MVF into F.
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
                ' The grouped layout uses the same right-to-left order, shifted one column: H for
                ' MVF through C for Count.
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

        '=============================================

        Try

            ' The #DIV/0! cleanup runs only when msoffice holds exactly this application string.
            If msoffice = "Excel.Application.14" Then

                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    'EXCEL 2010
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    ' Part matching (xlPart) replaces any cell text containing #DIV/0! with 0
                    ' across the statistic columns, so the zero-minimum MVF results show as 0.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End If
            End If
        Catch ex As Exception
        End Try

        '==================================================
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        ' A1 is selected so that the sheet is left scrolled to the top-left corner.
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' Restores the alert and screen-updating settings that were turned off at the start.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
