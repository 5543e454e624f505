' Post-processes the active Excel worksheet of an audit exceptions report.
' AddParentAndPrimaryGroup fills columns G and H with Parent and PrimaryGroup values looked up
' from a ledger sheet, turns them into static values, formats them and blanks unmatched lookups.
' CheckRecordsAvailableOrNot replaces an apparently empty report with a "No Records Found" marker
' and saves the workbook. Both act on whatever sheet is active and work through Excel's selection,
' so each edit is preceded by a Select.
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Exceptions"
    Private Sub AddParentAndPrimaryGroup()
        ' Taken before G and H are written; it gives the last data row only when the used range
        ' starts at row 1.
        Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-5] is column B; the lookup table is columns A to C, rows 2 to
        ' LedgersCnt, of the sheet named by Deleted_ShtName1, with exact match. With LedgersCnt =
        ' 50 the range is R2C1:R50C3, and index 2 returns column B of that sheet.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        ' From column H, RC[-6] is also column B; index 3 returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
        ' Relative references make each filled row look up its own column B value.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & lastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & lastRow).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' Pasting values over the formulas keeps the results but drops the dependency on the
        ' ledger sheet.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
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
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Extends from A1 to the last contiguous non-empty header, so formatting stops at the
        ' first blank header cell.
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

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
            ' Unmatched VLOOKUPs leave #N/A; cells whose whole content matches are emptied. Any
            ' error is swallowed so the routine still ends on A1.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
    Private Sub CheckRecordsAvailableOrNot()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Only A2, B2, A3 and B3 are tested; data elsewhere in rows 2 and 3 does not count.
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            ' Alerts are already off, so the save raises no prompt.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End If
    End Sub
#End Region
End Class
