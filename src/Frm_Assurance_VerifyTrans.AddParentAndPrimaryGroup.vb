Option Strict Off
Imports System.Data
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub AddParentAndPrimaryGroup()
        Dim RowsCount As Integer
        ' The used-row count sets how far the formulas are filled; for example, 50 used rows gives
        ' H2:I50.
        RowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"

        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        ' From column H, RC[-5] points to column C, and the lookup returns the second column of
        ' the three-column table with an exact match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' From column I, RC[-6] also points to column C, so both lookups use the same key and this
        ' one returns the third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I" & RowsCount))

        Globals.ThisAddIn.Application.ActiveSheet.Range("H2:I" & RowsCount).Select()
        ' Copying the filled range and pasting it back as values drops the dependence on the
        ' lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)

        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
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
        ' The selection runs from A1 to the last filled header cell on the right, so only the
        ' header row is centered.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
            .Select()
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
            ' Alerts are turned off so the replace shows no prompt, and any failure in this block
            ' is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
    Private Sub Delete_EmptyColumns()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ColCnt As Integer
        Dim ColIndex As Integer
        ColCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count
        ' Columns are walked from right to left so that a deletion only shifts columns that have
        ' already been checked.
        For ColIndex = ColCnt To 1 Step -1
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColIndex).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColIndex).EntireColumn.Delete
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub
End Class
