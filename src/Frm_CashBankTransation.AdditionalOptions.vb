' Reshapes the active worksheet of the Excel add-in into a per-row statistics table: it inserts a
' header row and six columns holding Count, Sum, Average, Minimum, Maximum and MVF for each row's
' numeric cells, then freezes those formulas into plain values. One test picks the layout. With no
' group-by column, or when DB_Trendline21 is "Summary", the statistics sit in B:G and data starts
' at H; otherwise they sit in C:H and data starts at I. Later steps can filter rows by Count onto
' a replacement sheet, drop statistics columns named in DB_Trendline14 and clear division errors,
' and all of them rely on these fixed column positions.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data.SqlClient
Imports System.Management
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on whatever sheet is active and reads shared settings (gReGroupBy,
    ''' DB_Trendline5/10/11/14/21, msoffice) that must already be set by the caller. It changes
    ''' gReGroupBy itself by stripping its brackets, so later readers see the changed value. Most
    ''' steps sit in their own Try so a failure in one stage does not stop the next.
    ''' </summary>
    Private Sub AdditionalOptions()
        ' Alerts stay off so that column deletes and the sheet delete run without confirmation
        ' prompts. Screen updating stays off to speed up the many Select calls; both are turned
        ' back on in the Finally block.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The outer Try/Finally makes sure alerts and screen updating are restored even when the
        ' unguarded row insert below throws.
        Try
        Try
            Globals.ThisAddIn.Application.Columns("B:B").ColumnWidth = 20.0
        Catch ex As Exception
        End Try
        ' The original row 1 moves down to row 2, so the new row 1 holds the headers and per-row
        ' formulas start at row 2.
        Globals.ThisAddIn.Application.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Try
            ' Summary layout: six columns are inserted at B, pushing the original column B and
            ' everything after it to H onward. Column A keeps its data and gets the DB_Trendline5
            ' header. Uses Or rather than OrElse, so both comparisons are always evaluated.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = (String.Concat(DB_Trendline5))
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
                ' Columns B:G are formatted as whole numbers, and then the header row is selected
                ' again so the bold, alignment and fill below apply to A1:G1 only.
                Globals.ThisAddIn.Application.Columns("B:G").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Globals.ThisAddIn.Application.Range("A1:G1").Select()
            ElseIf gReGroupBy <> "" Then
                ' Group-by layout: columns are inserted at C instead, so A (group-by value) and B
                ' (label) keep their place and the original data from C onward moves to I.
                Globals.ThisAddIn.Application.Columns("C:C").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select()

                ' Square brackets are removed before gReGroupBy is used as a header. For example
                ' "[Region]" becomes "Region". Because the shared variable itself is overwritten,
                ' this change outlasts this call.
                gReGroupBy = gReGroupBy.Replace("[", "")
                gReGroupBy = gReGroupBy.Replace("]", "")

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = (String.Concat(gReGroupBy))
                Globals.ThisAddIn.Application.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = (String.Concat(DB_Trendline5))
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
        ' Acts on whichever header range the branch above left selected (A1:G1 or A1:H1). If that
        ' branch failed, it acts on whatever selection remained.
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
            .Pattern = Excel.Constants.xlSolid
            .PatternColorIndex = Excel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With
        ' myCount is taken as the last data row. The header row is now filled, so the used range
        ' begins at row 1 and its row count equals the index of its last row. This value sizes
        ' every fill, copy and filter below.
        Dim myCount As Integer = 0
        Try
            myCount = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                Globals.ThisAddIn.Application.Range("B2").Select()
                ' Each statistic spans from the first data column to the sheet's last column. From
                ' B (column 2), RC[6] is H and RC[16382] is column 16384. The same right edge
                ' holds for each formula, e.g. C (3) + 16381 = 16384.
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
                ' MVF is (Maximum - Minimum) / Minimum. For example, a Minimum of 4 and a Maximum
                ' of 10 give (10 - 4) / 4 = 1.5. A Minimum of 0 yields #DIV/0!.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[-1]-RC[-2])/RC[-2]"
                Globals.ThisAddIn.Application.Range("B2:G2").Select()
                Try
                    ' Copies the relative formulas down to row myCount. A failed fill is ignored,
                    ' and the value paste below still runs on whatever range results.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("B2:G" & myCount))
                Catch ex1 As Exception
                End Try
                Globals.ThisAddIn.Application.Range("B2:G" & myCount).Select()
                Try
                    ' Pasting the range onto itself as values turns the formulas into numbers.
                    ' Without this, deleting Minimum or Maximum later would leave MVF with #REF!,
                    ' and copying the filtered rows to a new sheet would move the references.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False,
                                                                         Transpose:=False)
                    Globals.ThisAddIn.Application.Application.CutCopyMode = False
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Try
                    ' Average gets no decimals, and MVF keeps two decimals, e.g. 1.5 shows as
                    ' 1.50.
                    Globals.ThisAddIn.Application.Columns("D:D").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.Columns("G:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Globals.ThisAddIn.Application.Range("A1").Select()
                Catch ex1 As Exception
                End Try
            Else
                If gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C2").Select()
                    ' In the group-by layout everything is one column further right. From C
                    ' (column 3), RC[6] is I, where the data now starts, and RC[16381] is again
                    ' column 16384.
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
                    Try
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.Range("C2:H" & myCount))
                    Catch ex1 As Exception
                    End Try
                    Globals.ThisAddIn.Application.Range("C2:H" & myCount).Select()
                    Try
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Range("C2").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False,
                                                                             Transpose:=False)
                        Globals.ThisAddIn.Application.Application.CutCopyMode = False
                    Catch ex2 As Exception
                    End Try
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                    Try
                        Globals.ThisAddIn.Application.Columns("E:E").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                        Globals.ThisAddIn.Application.Columns("H:H").Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                        Globals.ThisAddIn.Application.Range("A1").Select()
                    Catch ex1 As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' The occurrence filter runs only when DB_Trendline10 matches this exact spelling. It
            ' keeps the rows whose Count is greater than the trimmed DB_Trendline11. For example,
            ' " 3 " becomes the criterion ">3".
            If DB_Trendline10 = "Occurence" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Range("B1").Select()
                    ' Field 2 of A1:F{myCount} is column B, the Count column in the summary
                    ' layout.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & myCount).AutoFilter(Field:=2, Criteria1:=String.Concat(">" & Trim(DB_Trendline11)), Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Only the header and the rows that pass the filter are copied. They become
                    ' the whole content of a new sheet, which replaces the original.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(XlCellType.xlCellTypeVisible).Copy()
                    Dim myName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    ' The candidate name is the active sheet's name with "$" removed plus "_EC".
                    ' It is passed through ListOfSheetNames, and the returned name is given to the
                    ' new sheet.
                    Dim myJ As String = myName.Replace("$", "")
                    myJ = (myJ + "_EC")
                    myJ = ListOfSheetNames(myJ)
                    ' The new sheet is added after the active one and becomes active, so Paste and
                    ' the rename apply to it.
                    Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = myJ
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The original sheet must be deleted before the new sheet takes its name,
                    ' because sheet names in a workbook must be unique. In the end the filtered
                    ' copy holds the original name.
                    Globals.ThisAddIn.Application.Sheets((myName)).Delete()
                    Globals.ThisAddIn.Application.Sheets((myJ)).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = (myName)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Range("C1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Group-by layout: the Count column is C, so the filter uses field 3 over
                    ' A1:G{myCount}.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$G$" & myCount).AutoFilter(Field:=3, Criteria1:=String.Concat(">" & Trim(DB_Trendline11)), Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(XlCellType.xlCellTypeVisible).Copy()
                    Dim myName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    Dim myJ As String = myName.Replace("$", "")
                    myJ = (myJ + "_EC")
                    myJ = ListOfSheetNames(myJ)
                    Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.name = myJ
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.columns.Autofit()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets((myName)).Delete()
                    Globals.ThisAddIn.Application.Sheets((myJ)).Activate()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = (myName)
                End If
            End If
        Catch ex As Exception
            ' Unlike the other stages, a failure here is reported to the user. The message shows
            ' the exception text, and the remaining steps still run.
            System.Windows.Forms.MessageBox.Show("The occurrence filter could not be completed: " & ex.Message)
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Statistics columns are dropped when DB_Trendline14 contains the matching "NA..."
            ' marker, a plain substring test. They are deleted from right to left so each letter
            ' still points to its own column. Deleting Sum (C) first would shift MVF from G to F,
            ' and the later "G:G" delete would then remove data.
            If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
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
                ' The same right-to-left deletion is used for the group-by layout, where the
                ' statistics sit one column further right (C through H).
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
            ' Runs only when msoffice holds exactly this string. It replaces "#DIV/0!" with 0 in
            ' the statistics columns, such as an Average over a row with no numbers or an MVF
            ' whose Minimum is 0. The column ranges are fixed and are not adjusted for any columns
            ' deleted above.
            If msoffice = "Excel.Application.14" Then
                If gReGroupBy = "" Or DB_Trendline21 = "Summary" Then
                    Globals.ThisAddIn.Application.Columns("B:G").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=XlLookAt.xlPart,
                                                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                                                    SearchFormat:=False, ReplaceFormat:=False)
                ElseIf gReGroupBy <> "" Then
                    Globals.ThisAddIn.Application.Columns("C:H").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=XlLookAt.xlPart,
                                                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                                                    SearchFormat:=False, ReplaceFormat:=False)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Sized last so the widths fit the final headers and values, after columns were inserted,
        ' filtered or deleted.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        Finally
        ' Runs on every exit path, so Excel never stays with alerts or screen updating turned off
        ' after this method.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
