' Adds Parent and PrimaryGroup columns to the sheet named by Act_ShtName by looking up each column
' A value in the Deleted_ShtName1 sheet, then turns the results into plain values and formats the
' sheet. Act_ShtName, Deleted_ShtName1 and LedgersCnt must be set before the call. Every step acts
' on the current selection, so the order of the Select calls matters.
Imports System.Net.Http
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports WINCER_GRD.GRD
Imports WINCER_PF.Pf

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub AccountForNext3Options()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
        ' The used-range row count is taken as the last data row. It is raised to at least 2 so
        ' that row 2 always gets the formulas.
        Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        If lRow < 2 Then lRow = 2
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' From column F, RC[-5] is column A. Column 2 of rows 2 to LedgersCnt is returned with
        ' exact matching, so LedgersCnt = 50 gives R2C1:R50C3.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-6] is also column A, and the third lookup column is returned.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        ' Fill down only when there is more than one data row. When lRow is 2, the destination
        ' would be just the source cells.
        If lRow > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & lRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & lRow & "").Select()
        ' Copying and pasting as values replaces the formulas with their results, so the columns
        ' no longer depend on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Constants.xlContext
            .MergeCells = False
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Selects the header row from A1 across to the last contiguous filled cell so it can be
        ' centred.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Constants.xlCenter
            .VerticalAlignment = Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Constants.xlContext
            .MergeCells = False
        End With
        Try
            ' Alerts are turned off so that Replace shows no prompt. Any error here is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' Clears cells showing #N/A, which VLOOKUP returns when a column A value is not found
            ' in the lookup range.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
End Class
