' Adds two lookup columns to the sheet named by Act_ShtName. Each row's column A key is matched
' exactly against the first column of the sheet named by Deleted_ShtName1, and that table's second
' and third columns go into D "Parent" and E "PrimaryGroup". The formulas are filled down, turned
' into fixed values and formatted, and unmatched rows are left blank.
Imports System.Net.Http.Headers
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub AccountFor3Options4Acs()

        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()

        ' This used-range row count, header included, is the last row filled. With a header and 50
        ' data rows it is 51, so D2:E51 gets formulas.
        Dim Data_Cnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' From column D, RC[-3] points to column A of the same row, as RC[-4] does from E. With
        ' LedgersCnt 200 the table is A2:C200, and the final 0 requires an exact match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & Data_Cnt & ""))

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & Data_Cnt & "").Select()
        ' Pasting values over the formulas keeps the results fixed even if the lookup sheet later
        ' changes.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks _
            :=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False


        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()


        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        ' The selection runs from A1 to the last filled cell before a blank, so only the
        ' contiguous header row is centered.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With

        ' Keys missing from the table leave #N/A in D or E, and these are replaced with blanks.
        ' Any error raised here is ignored.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, _
                SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub
End Class
