' Fills two lookup columns on the sheet named by Act_ShtName. For each row, it takes the key in
' column A and finds the matching row on the Deleted_ShtName1 sheet, which it searches from row 2
' to row LedgersCnt, then copies that row's second and third columns into F and G. The formulas
' are turned into fixed values, misses are blanked, and the columns and header row are formatted.
Imports System.Data.SqlClient
Imports System.XML.XPath
Imports System.Data.OleDb
Imports WINCER_Tab.CustomTab
Imports WINCER.cls_TallyVariables
Imports System.Management
Imports T_CAAT.Common_Procedures
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub AccountForNext3Options()
        Globals.ThisAddIn.Application.Sheets("" & Act_ShtName & "").Select()
        ' UsedRange.Rows.Count sets how far the formulas are filled down. It matches the last data
        ' row only when the used range starts at row 1; for example, 50 used rows means F2:G50 is
        ' filled.
        Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' RC[-5] from column F and RC[-6] from column G both point at column A of the same row.
        ' The final argument 0 forces an exact match, so any key that is not found gives #N/A.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & LastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & LastRow).Select()
        ' Copying the range and pasting it as values replaces the VLOOKUPs with their results, so
        ' the columns no longer depend on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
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
        ' The header row is centred from A1 across to the last filled cell to its right, which
        ' includes the new F and G headers.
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
            ' DisplayAlerts is turned off so Replace shows no prompt when nothing matches. Any
            ' error from this block is swallowed, and the macro still ends with A1 selected.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            ' LookAt xlWhole clears only cells whose whole content is #N/A, which is what a failed
            ' lookup leaves behind.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

End Class
