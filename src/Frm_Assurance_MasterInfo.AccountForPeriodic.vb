' Adds Parent and PrimaryGroup columns (E and F) to the account sheet named by Act_ShtName,
' filling each row with a VLOOKUP on column A against the sheet named by Deleted_ShtName1. It then
' turns those formulas into static values, formats the sheet, and sorts the data by column B,
' descending. Every step works through Excel's active selection, so each Select must run before
' the call that uses it. On any error a message is shown and unmatched lookups are blanked in E:F.
' The same blanking then runs again after the main block, whether or not it failed.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Newtonsoft.Json
Imports T_CAAT.ClsConstant
Imports T_CAAT.ClsGeneral
Imports Microsoft.Win32.TaskScheduler


Imports T_CAAT.FrmTemp
Imports T_CAAT.Globals_CAAT
Imports WINCER_GRD
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Accounting For Periodic"
    ' _____________________________________ 3.6 Account for Periodic _______________________________________________
    Private Sub AccountForPeriodic()
        Try
            Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
            ' This is the number of rows in the used range, not the index of the last row. The two
            ' are equal only when the used range starts at row 1. It bounds both the autofill and
            ' the sort below.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' From column E, RC[-4] is column A of the same row. The formula searches rows 2
            ' through LedgersCnt, columns 1 to 4, of the lookup sheet and returns column 2 on an
            ' exact match (last argument 0). For example, E7 looks up A7.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            ' From column F, RC[-5] also points at column A. Here the third column of the same
            ' lookup range is returned.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select()
            ' If AutoFill fails, the error is swallowed here so the paste-as-values step below
            ' still runs on whatever E:F holds.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & lastRow))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & lastRow).Select()
            ' The range is copied and pasted back onto itself as values, so E:F no longer depend
            ' on the lookup sheet. Rows with no match keep the #N/A result as a value until the
            ' Replace calls below blank it.
            Globals.ThisAddIn.Application.Selection.Copy()

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Clears the copy marquee left by Copy so later selections are not treated as paste
            ' targets.
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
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
            ' Extends the selection from A1 to the last filled cell before the first gap in row 1,
            ' so only the header cells are centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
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

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
            ' Only one sort key is used: column B from row 2 to lastRow, in descending order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastRow), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort
                ' The sort range includes the header row, and Header = xlYes keeps row 1 in place
                ' while columns A to F of every data row move together.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastRow))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Account for Periodic could not be completed: " & ex.Message, "Account for Periodic", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            ' Cleanup runs only when the account sheet is still active, compared without regard to
            ' case. Otherwise Exit Sub leaves the method entirely, which also skips the cleanup
            ' blocks after this Try.
            If Not String.Equals(CStr(Globals.ThisAddIn.Application.ActiveSheet.Name), Act_ShtName, StringComparison.OrdinalIgnoreCase) Then Exit Sub
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            ' LookAt xlWhole clears only cells whose entire content is #N/A, leaving other text in
            ' E:F untouched.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch
            End Try
        End Try
        ' This block runs after the main work whether it succeeded or its error was handled. It
        ' acts on whichever sheet is active and ignores its own errors.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try

        ' Repeats the blanking for #REF! values, again ignoring any error.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        ' Leaves A1 selected on the active sheet in every path that reaches the end of the method.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub
#End Region

End Class
