' Fills column H (Parent) and column I (PrimaryGroup) on the sheet named by Act_ShtName by looking
' up each row's column C value in the first three columns of the sheet named by Deleted_ShtName1.
' It then turns the results into fixed values and formats the sheet. Every step acts on Excel's
' active sheet and current selection, so each step depends on the one before it having selected
' the right range. Act_ShtName, Deleted_ShtName1 and LedgersCnt must already hold values, and the
' lookup sheet must have its data in rows 2 to LedgersCnt.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Logging
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Color
Imports Microsoft.Office.Tools.Excel
Imports System.Drawing

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

#Region "Global Declaration"
#End Region

    '3 options Code
    Private Sub AccountFor3Options()
        'Maintain Parent for 3 options
        Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
        ' The used range's row count equals the last row only when data starts at row 1; with 40
        ' rows starting there, the fill stops at row 40.
        Dim Last_RowNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        ' From column H, RC[-5] is column C of the same row, and the 0 asks for an exact match;
        ' with LedgersCnt = 50 the table is A2:C50, and column 2 of it is returned.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' From column I, RC[-6] is also column C; this lookup returns column 3 of the same table.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I2").Select()
        ' AutoFill copies both relative formulas down to the last row.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I" & Last_RowNumber))
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I" & Last_RowNumber & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        ' Pasting values over the formulas keeps the results fixed if the lookup sheet later
        ' changes or is removed.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = (False)
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = XlHAlign.xlHAlignLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = XlReadingOrder.xlContext
            .MergeCells = False
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' End(xlToRight) stops at the first blank header cell, so headers after a gap are not
        ' centred.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
            .VerticalAlignment = XlVAlign.xlVAlignCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = XlReadingOrder.xlContext
            .MergeCells = False
        End With
        ' Any error during the cleanup is swallowed, so the method still ends by selecting A1.
        Try
            ' Alerts are switched off so Replace shows no prompt, and they are not switched back
            ' on here.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
            ' Rows whose code was not found keep #N/A after the paste; this whole-cell replace
            ' leaves those cells blank.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole,
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


    End Sub

End Class
