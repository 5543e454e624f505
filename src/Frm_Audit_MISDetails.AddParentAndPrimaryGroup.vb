' Fills and tidies the active Excel sheet through the add-in's Application object.
' AddParentAndPrimaryGroup looks up each column B value on the sheet named by Deleted_ShtName1,
' writes Parent and PrimaryGroup into columns G and H, turns the formulas into plain values,
' formats the sheet and blanks unmatched lookups. CheckRecordsAvailableOrNot replaces an empty
' report with a "No Records Found" message and saves the workbook. Nearly every step selects a
' range first and then acts on Selection or ActiveCell, so the order of calls matters.
Imports PRISAREX_PF
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub AddParentAndPrimaryGroup()
        ' The used row count becomes the last row to fill, counted from row 1. For example, a
        ' header plus 50 data rows gives 51, so G2:H51 is filled.
        Dim LastRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        ' RC[-5] from column G points at column B. The table is columns 1 to 3, rows 2 to
        ' LedgersCnt, and column 2 is returned. Exact match (0) makes a missing key give #N/A.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
        ' From column H, RC[-6] also points at column B. This lookup returns the table's third
        ' column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
        ' AutoFill copies the relative formulas down to every data row.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRowCount))

        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRowCount).Select
        Globals.ThisAddIn.Application.Selection.Copy
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select

        ' Pasting values over the same range replaces the formulas with their results, so the
        ' cells stop depending on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks _
            :=False, Transpose:=False)
        ' Clears the copy marquee left by the Copy call.
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select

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

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        ' Extends the selection from A1 rightward to the last filled header cell before the first
        ' blank one, so that header row is centred.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
            .Select
        End With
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

        ' Any exception from the replace is swallowed, and the method still ends with A1 selected.
        Try
            'Need to change NA to blank 
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
            ' Matches whole cells only, so lookups that found no key become empty cells.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="",
                                                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                     MatchCase:=False,
                                                     SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub

    Private Sub CheckRecordsAvailableOrNot()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' All four cells A2, B2, A3 and B3 must be empty to count as no records.
        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing Then
            ' ClearContents on the whole grid removes values but keeps formatting.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
            Globals.ThisAddIn.Application.Selection.ClearContents
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' After the clear, B1 is empty, so End(xlToRight) runs to the sheet's last column.
            ' Every column from B onward is therefore deleted, leaving only the message in column
            ' A.
            With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                .Select
            End With
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            ' DisplayAlerts was turned off at the start of this method, so the save runs without
            ' prompts.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        End If

    End Sub
End Class
