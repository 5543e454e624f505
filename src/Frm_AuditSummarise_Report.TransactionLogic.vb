' Adds two lookup columns, F and G, to the sheet named by Org_SheetName, matching each row's
' column A against the table on the sheet named by Deleted_ShtName1. The looked-up formulas are
' replaced by their values. Rows are then sorted on column E and cells left unmatched are blanked.
' Every step acts on the active sheet or selection, so the order of selections matters.
Option Explicit On
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.Modules

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Org_SheetName, Deleted_ShtName1 and LedgersCnt must be set before this runs, and LedgersCnt
    ''' is used as the lookup table's last row.
    ''' </summary>
    Private Sub TransactionLogic()
        Globals.ThisAddIn.Application.Sheets(Org_SheetName).Select()
        ' The used row count serves as the last data row, which holds only while the used range
        ' starts in row 1: a header plus 10 data rows gives 11, so the fill covers F2:G11.
        Dim LastRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' RC[-5] from column F and RC[-6] from column G both point at column A, and 0 forces an
        ' exact match. F returns the table's column 2 and G its column 3.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & LastRows))
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & LastRows).Select()
        ' Pasting values over the same range freezes the lookups, while unmatched rows keep the
        ' #N/A value.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        'Sort Seq-Wise
        'Register 
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
        'Register Based on Seq
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRows), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)   'Large to Small
        'Apply All 
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
            ' Columns A to G are sorted together so the new columns stay with their rows, and row
            ' 1 is kept as the header.
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & LastRows))
            .Header = XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' Whole-cell replace targets the #N/A left by failed lookups, and any error raised
            ' here is ignored.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                              MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
End Class
