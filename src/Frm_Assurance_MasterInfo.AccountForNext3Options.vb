' Adds Parent and PrimaryGroup columns to the sheet named by Act_ShtName by looking up each column
' A key in the first four columns of the Deleted_ShtName1 sheet. The lookup formulas are
' autofilled to the last used row and then replaced by their values. Columns are then autofitted,
' the new columns aligned left and the header row centered, and lookup misses cleared.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Win32
Imports System.Drawing.Printing

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub AccountForNext3Options()
        ' A Nothing sheet name is passed to Sheets as an empty string.
        Globals.ThisAddIn.Application.Sheets(If(Act_ShtName, "")).Select()
        ' The used range's row count is taken as the last data row, so the fill covers rows 2 to
        ' that count.
        Dim dLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' From column F, RC[-5] is column A. The table runs from row 2 to LedgersCnt over columns
        ' 1 to 4, index 2 returns its second column, and the final 0 requires an exact match,
        ' giving #N/A when a key is absent.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-6] is also column A. Index 3 returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        ' Relative references shift as they fill, so row 10 looks up A10.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & dLastRow))

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & dLastRow & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' Pasting values over the same cells drops the formulas, so the results no longer depend
        ' on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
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
        ' This extends right from A1 to the last contiguous filled header cell.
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
            ' Alerts are turned off to suppress Excel's prompts during the replace. Any exception
            ' from this block is swallowed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' With xlWhole, only cells whose entire content is #N/A are emptied.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub
End Class
