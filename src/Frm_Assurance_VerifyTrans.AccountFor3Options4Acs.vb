' Adds Parent and PrimaryGroup columns to the sheet named by Act_ShtName by looking up each column
' A value in the first three columns of the sheet named by Deleted_ShtName1. The lookups are
' written in row 2, filled down and pasted back as values, then unmatched results are blanked.
' Every step acts on whatever the previous Select left active.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub AccountFor3Options4Acs()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
        ' LR is the used-row count, taken as the last data row; with 50 used rows the fill covers
        ' D2:E50.
        Dim LR As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' From column D, RC[-3] is column A of the same row; the exact-match lookup spans rows 2
        ' to LedgersCnt and returns the second column, while E takes the third.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & LR))
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & LR & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' Pasting values over the formulas keeps the results fixed if the lookup sheet later
        ' changes.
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
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Extends from A1 to the last contiguous header, so only the header row is centred.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
            .Select()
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
        Try
            ' With alerts off, Excel shows no dialog when Replace finds nothing, and any error
            ' here is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                        SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
End Class
