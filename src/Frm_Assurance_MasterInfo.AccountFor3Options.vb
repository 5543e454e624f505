' Adds two lookup columns to the sheet named by Act_ShtName, then formats and sorts it. Each row's
' column A value is matched exactly against the first column of rows 2 to LedgersCnt on the sheet
' named by Deleted_ShtName1. That table's second and third columns fill D (Parent) and E
' (PrimaryGroup). The formulas are then frozen as values, the sheet is sorted by column B
' descending, and failed lookups are blanked.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form


    Private Sub AccountFor3Options()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
        ' Read before anything is written, this count is the last row for the fill, copy and sort;
        ' with data in rows 1 to 200 it is 200, so formulas reach D200:E200.
        Dim lastUsedRowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' From column D, RC[-3] points at column A of the same row; the final 0 demands an exact
        ' match, so a missing key gives #N/A.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' From column E, RC[-4] also points at column A, so both columns share one key and this
        ' one returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

        '===================================================================================================
        '==========================Auto FIL========================

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select()
        Try
            ' Any error from the fill is ignored so the formatting and sorting below still run.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & lastUsedRowcount & ""))
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & lastUsedRowcount & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' Pasting the block onto itself as values replaces the formulas with their results, so D
        ' and E no longer depend on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        '==============================================================================================================================
        '================================================= Alignment Middle ==============================================
        '=============================================================================================================================
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' The selection runs from A1 to the last filled cell on its right, so only the contiguous
        ' header row is centered.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        ' Old sort keys are cleared first; otherwise the key on B would be added after them.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort.SortFields.Clear()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastUsedRowcount & ""), _
                        SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, _
                        DataOption:=Excel.XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName & "").Sort
            ' Because Header is xlYes, row 1 stays on top and only rows 2 to lastUsedRowcount are
            ' reordered across columns A to E.
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:E" & lastUsedRowcount & ""))
            .Header = Excel.XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Excel.Constants.xlBoth
            .SortMethod = Excel.XlSortMethod.xlPinYin
            .Apply()
        End With
        Dim prevDisplayAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            ' Stops Excel's dialog when no #N/A is found. Alerts are restored after the replace.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select
            ' Whole-cell matching clears only cells showing exactly #N/A, which are the failed
            ' lookups kept by the value paste.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception

        Finally
            ' This runs whether or not the replace fails, so the earlier alert setting is put
            ' back.
            Globals.ThisAddIn.Application.DisplayAlerts = prevDisplayAlerts
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub

End Class
