Imports System.Runtime.InteropServices.ComTypes
Imports Excel = Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports T_CAAT.Universal
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills B and C of Act_ShtName with the parent and primary group for each key in column A,
    ''' taken from columns 2 and 3 of Deleted_ShtName1, and then deletes that sheet. Act_ShtName,
    ''' Deleted_ShtName1 and LedgersCnt must be set first. Existing values in columns B and C are
    ''' overwritten.
    ''' </summary>
    Private Sub AddParentAndPrimaryGroup()
        Call STartProgressBar()
        Try
            Globals.ThisAddIn.Application.Sheets(Act_ShtName & "").Select()
            ' This count is used as the last row number, so it is only correct when the used range
            ' starts in row 1.
            Dim LastCellMrJoin As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' This is an exact-match lookup over rows 2 to LedgersCnt. For example, LedgersCnt =
            ' 50 gives R2C1:R50C3, so ledgers below that row are never found.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' When there is only one data row, the destination equals the source and AutoFill
                ' raises an error. That error is ignored, and row 2 keeps its formulas.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastCellMrJoin & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastCellMrJoin & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Values must replace the formulas before the lookup sheet is deleted, or every cell
            ' would turn into a #REF! error.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlBoth
                .VerticalAlignment = Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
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
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select
                ' Keys with no match come back as #N/A. The whole-cell match blanks only those
                ' cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole,
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' On failure, the lookup sheet is still removed here. The second delete below then
            ' fails and is ignored.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete()
            Call EndProgressBar()
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1 & "").Delete()
        Catch ex As Exception

        End Try
        Call EndProgressBar()
    End Sub

End Class
