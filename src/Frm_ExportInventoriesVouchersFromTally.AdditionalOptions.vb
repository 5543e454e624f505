' Turns the active worksheet's rows into a table with Count, Sum, Average, Minimum, Maximum and
' MVF columns per row, steered by the shared settings gReGroupBy, DB_Trendline5, DB_Trendline10,
' DB_Trendline11, DB_Trendline14, DB_Trendline21 and msoffice. The single method works in fixed
' stages. It inserts a header row and six statistic columns, then labels and styles the header. It
' fills formulas down to the last used row and freezes them as values. It can then keep only rows
' whose Count exceeds a threshold by rebuilding the sheet, delete the statistic columns the
' settings exclude, and for one msoffice value turn #DIV/0! into 0. Two layouts run through every
' stage: without a group-by column (or in "Summary" mode) the statistics sit in B:G and data
' starts at H; with one they sit in C:H and data starts at I.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only through the active sheet and the current selection, so the sheet to summarise
    ''' must be active and each stage depends on the Select calls before it. Stage order matters:
    ''' values are frozen before the sheet is rebuilt, and the Count filter runs before any column
    ''' is dropped, so the column letters each stage uses still match the layout built first. Most
    ''' stages sit in their own Try that swallows errors, so a failing stage leaves later stages to
    ''' run on whatever state it left.
    ''' </summary>
    Private Sub AdditionalOptions()
        ' Alerts stay off through the sheet delete further down, which would otherwise stop for a
        ' confirmation prompt; screen updating is off so the many Select calls do not redraw.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Column B is widened before the inserts below shift columns, so where this width ends
            ' up depends on the layout chosen next; in the grouped layout the inserts start at C
            ' and B keeps it.
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20
        Catch ex As Exception
        End Try
        ' A blank row is inserted above the existing data to hold the header labels, so every data
        ' row moves down one and data starts in row 2.
        Globals.ThisAddIn.Application.Rows("1:1").Select
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, _
                 CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


        Try
            ' Summary layout, used when there is no group-by column or DB_Trendline21 is
            ' "Summary": column A keeps its content under the DB_Trendline5 header, and six blank
            ' columns inserted at B push the original column B to H, where the statistic formulas
            ' start reading.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Columns("B:B").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                ' Headers are written in a fixed order, Count in B through MVF in G, which the
                ' later column deletions and the Count filter rely on.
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
                ' Format "0" shows the statistics as whole numbers; after the values are frozen,
                ' MVF is given two decimals instead.
                Globals.ThisAddIn.Application.Columns("B:G").Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                ' The header row is left selected because the bold, alignment and fill settings
                ' below are applied to Selection.
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
            ElseIf gReGroupBy <> "" Then
                ' Grouped layout: column A holds the group-by values and B the DB_Trendline5
                ' column, so the six blank columns go in at C and the original column C moves to
                ' I.
                Globals.ThisAddIn.Application.Columns("C:C").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Square brackets are stripped before the name is used as a header; this changes
                ' the shared gReGroupBy itself, so later code sees the bracket-free value.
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
                Globals.ThisAddIn.Application.Columns("C:H").Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Globals.ThisAddIn.Application.Range("A1:H1").Select()
            End If
        Catch ex As Exception
        End Try
        ' Applies to the header row left selected by the branch above; if that branch threw, it
        ' goes to whatever was last selected.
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
        ' The fill is given as a color number (65535) through Color rather than a palette index.
        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With
        Dim nRows As Integer = 0
        Try
            ' The used range's row count is taken as the last row number, which holds because the
            ' header now fills row 1. Example: 10 data rows plus the header give nRows = 11.
            nRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' Each statistic reads from the first data column to the grid's last column: from
                ' B, RC[6] is column 8 (H) and RC[16382] is column 2 + 16382 = 16384, the last
                ' column. The offsets shrink by one per column to the right so that every formula
                ' covers the same H-to-end span of its row.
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
                ' MVF is (Maximum - Minimum) / Minimum from the two cells to its left: Minimum 4
                ' and Maximum 10 give (10 - 4) / 4 = 1.5. A Minimum of 0 yields #DIV/0!, which is
                ' cleared further down only for one msoffice value.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("B2:G2").Select()
                ' Row 2 already holds the formulas, so fill-down is needed only when there is more
                ' than one data row; with nRows = 11 they are copied to B2:G11.
                If nRows > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & nRows & ""))
                End If
                ' The statistic block is copied and pasted back as values onto itself, replacing
                ' formulas with their results, so the numbers are fixed before the sheet is
                ' rebuilt from a copy and before columns are deleted.
                Globals.ThisAddIn.Application.Range("B2:G" & nRows & "").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:= _
                    False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Try
                    ' Average is shown as whole numbers and MVF with two decimals; the formats are
                    ' set after the paste so they apply to the frozen values.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex As Exception
                End Try
            ElseIf gReGroupBy <> "" Then
                Globals.ThisAddIn.Application.Range("C2").Select()
                ' Same formulas as the summary layout, one column further right: from C, RC[6] is
                ' column 9 (I), where data starts in this layout, and RC[16381] is again column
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
                ' MVF from Maximum in G and Minimum in F, the same ratio as in the summary layout.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("C2:H2").Select()
                If nRows > 2 Then
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & nRows & ""))
                End If
                ' Formulas are frozen as values here too, for the same reason as in the summary
                ' layout.
                Globals.ThisAddIn.Application.Range("C2:H" & nRows & "").Select()
                Try
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:= _
                    False, Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Try
                    ' In this layout Average is column E and MVF column H.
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
            ' Occurrence mode ("Occurence" as the setting spells it) keeps only rows whose Count
            ' exceeds DB_Trendline11. It filters, copies the visible rows to a new sheet and lets
            ' that sheet take over the original's name.
            If DB_Trendline10 = "Occurence" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Field 2 of A:F is column B, the Count column. The criterion is built as
                    ' text, so DB_Trendline11 = " 3 " gives ">3". The header row stays visible and
                    ' is copied with the data.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & nRows & "").AutoFilter(Field:=2, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Only visible cells are copied, so filtered-out rows are dropped and the kept
                    ' rows land contiguously on the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim theName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' A temporary name is needed because two sheets cannot share a name while the
                    ' original still exists: "$" is removed and "_EC" appended, and the value
                    ' ListOfSheetNames returns for that becomes the new sheet's name.
                    Dim newsheetname As String = theName.Replace("$", "")
                    newsheetname = newsheetname & "_EC"
                    newsheetname = ListOfSheetNames(newsheetname)
                    ' The new sheet is added right after the active one and becomes active, so
                    ' Paste writes into it.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = newsheetname
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With alerts off the original sheet is deleted without a prompt. The filtered
                    ' copy is then activated and renamed to the original name, so later stages and
                    ' the user see a single sheet under that name.
                    Globals.ThisAddIn.Application.Sheets(theName).Delete
                    Globals.ThisAddIn.Application.Sheets(newsheetname).Activate
                    Globals.ThisAddIn.Application.ActiveSheet.Name = theName
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Grouped layout filters A:G on field 3, column C, where Count sits in this
                    ' layout; the rebuilding steps match the summary branch.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & nRows & "").AutoFilter(Field:=3, Criteria1:=">" & Trim(DB_Trendline11) & "", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
                    Dim theName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim newsheetname As String = theName.Replace("$", "")
                    newsheetname = newsheetname & "_EC"
                    newsheetname = ListOfSheetNames(newsheetname)
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = newsheetname
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(theName).Delete
                    Globals.ThisAddIn.Application.Sheets(newsheetname).Activate
                    Globals.ThisAddIn.Application.ActiveSheet.Name = theName
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                ' A statistic column is deleted when its "NA..." marker appears in DB_Trendline14.
                ' Deletion runs from the rightmost (MVF in G) leftwards, so no deletion changes
                ' the letters of columns still to be checked. Example: with NAMVF and NASum, G is
                ' deleted, then C. A Nothing DB_Trendline14 makes Contains throw, and the Catch
                ' skips every deletion.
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
                ' Same order one column further right: MVF in H through Count in C.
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
            ' Only when msoffice is "Excel.Application.14", #DIV/0! in the statistic columns is
            ' replaced with 0, for example MVF on rows whose Minimum was 0.
            If msoffice = "Excel.Application.14" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:= _
                    Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                End If
            End If
        Catch ex As Exception
        End Try

        ' Autofit, the final A1 selection and the restore of DisplayAlerts and ScreenUpdating run
        ' outside any Try, and these last two lines return Excel to its normal behaviour after the
        ' stages above.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
        Globals.ThisAddIn.Application.Range("A1").Select
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
