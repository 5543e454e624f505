' Fills the Parent and PrimaryGroup columns on the sheet named by Act_ShtName by looking up each
' row's column A value in the first three columns of the Deleted_ShtName1 sheet. The lookups are
' then frozen as plain values, and the columns and header row are formatted. Every step works
' through Excel's selection: one line selects a range and the next acts on Application.Selection,
' so the order of the Select calls matters. Act_ShtName, Deleted_ShtName1 and LedgersCnt must hold
' valid values before the call. RemoveNotApplicable separately blanks error texts across whichever
' sheet is active.
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports T_CAAT.GlobalClass

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub AccountForNext3Options()
        Globals.ThisAddIn.Application.Sheets("" & Act_ShtName & "").Select
        ' The row count of the used range serves as the last row number, which only holds when the
        ' used range starts at row 1.
        Dim lastUsedRowNum As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
        ' From column F, RC[-5] points at column A of the same row. With LedgersCnt = 500, the
        ' table is R2C1:R500C3, and index 2 with match type 0 returns the second column on an
        ' exact match only.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        ' From column G, RC[-6] also points at column A; index 3 returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
        ' The relative formulas are filled down to lastUsedRowNum, so a value of 120 fills
        ' F2:G120.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" + CStr(lastUsedRowNum) + ""))
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" + CStr(lastUsedRowNum) + "").Select
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
        ' Pasting values over the formulas keeps the results fixed even if the lookup sheet later
        ' changes.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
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
        ' This extends from A1 to the last contiguous non-empty header cell on the right, so a
        ' blank header cell stops the centring there.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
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
            ' Turning alerts off keeps Excel from stopping on a prompt during Replace.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
            ' With xlWhole, only cells whose entire content is the lookup's not-found result are
            ' cleared. This leaves accounts with no match blank.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole,
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Catch ex As Exception

        End Try
        ' The method ends with A1 selected whether or not the replace above failed, since any
        ' exception there is swallowed.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub
    ''' <summary>
    ''' Each error text gets its own Try block, so a failure on one replacement does not skip the
    ''' others.
    ''' </summary>
    Private Sub RemoveNotApplicable()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole,
                                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=XlLookAt.xlWhole,
                                           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#VALUE!", Replacement:="", LookAt:=XlLookAt.xlWhole,
                       SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try


    End Sub

End Class
