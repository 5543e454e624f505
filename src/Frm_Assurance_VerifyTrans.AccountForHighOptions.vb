' Adds "Parent" and "PrimaryGroup" columns F and G to the sheet named by Act_ShtName, looking up
' each row's column A key in sheet Deleted_ShtName1. It then freezes the results as values,
' formats the sheet and blanks unmatched lookups. Act_ShtName, Deleted_ShtName1 and LedgersCnt
' must be set before the call. Every step works on the current Selection or ActiveCell, so each
' Select must come before the call that uses it.
Imports Microsoft.Office.Interop

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form


    Private Sub AccountForHighOptions()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
        Dim i As Integer
        ' The used-range row count serves as the last data row, e.g. 50 rows gives a fill over
        ' F2:G50.
        i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' From column F, RC[-5] is column A of the same row. The table is A2 to C of row
        ' LedgersCnt, and index 2 returns its second column. The 0 makes it an exact match, so
        ' missing keys give #N/A.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-6] is also column A, and index 3 returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & i))

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & i & "").Select()
        ' Pasting values over the same block replaces the formulas, so F and G no longer depend on
        ' the lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        ' Clears the copy marquee left by the Copy above.
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()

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

        ' Extends the selection from A1 to the last contiguous filled header cell, so only the
        ' header row is centred.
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
            ' Alerts are turned off so the Replace below raises no prompt, and any exception from
            ' these steps is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' Whole-cell matching blanks only cells that hold exactly #N/A, meaning keys not found
            ' in the lookup table.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="",
                                                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                                                            ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        ' Leaves A1 selected whether or not the Try block finished.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
End Class
