' Adds two lookup columns, Parent and PrimaryGroup, to the vouchers sheet named by Act_ShtName,
' filling them from the ledger sheet named by Deleted_ShtName1. It then formats the sheet and
' sorts it on column B. The lookups are written as formulas and then turned into plain values. Any
' #N/A or #REF! results left in those columns are blanked. A separate checkbox handler keeps the
' additional fixed-assets option usable only while the fixed-assets option is ticked.
Imports System.Data.OleDb
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses the shared fields Act_ShtName, Deleted_ShtName1 and LedgersCnt, so they must be set
    ''' before this runs. Every step works on the active sheet and selection, so the order of the
    ''' Select calls matters.
    ''' </summary>
    Sub AccountForPeriodic()
        Dim VouchersCnt As Integer
        Try
            Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select
            ' Row count of the used range, which includes the header row. If the data starts in
            ' row 1 and the count is 51, rows 2 to 51 get lookups.
            VouchersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            ' Column A of the current row (RC[-4] from E, RC[-5] from F) is matched exactly
            ' against column 1 of the ledger sheet. The match covers rows 2 to LedgersCnt, and E
            ' takes column 2 while F takes column 3. A key with no match returns #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select
            ' If the fill fails, for example when there is only a header row, the error is ignored
            ' and only row 2 holds formulas.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & VouchersCnt & ""))
            Catch ex As Exception
            End Try


            ' Pasting values over the formulas makes E:F independent of the ledger sheet, so the
            ' later sort and error clean-up act on fixed results.
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & VouchersCnt & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks _
                :=False, Transpose:=False)
            'clear the copied content from clipboard 
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit

            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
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
            ' Selects row 1 from A to the last filled cell before a blank, so only the header
            ' cells are centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                .Select
            End With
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

            ' Clearing old sort keys ensures the sort uses column B alone, in descending order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear
            'Perform sort
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:= _
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & VouchersCnt & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:= _
                Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort
                ' The range starts at row 1 and Header is xlYes, so the header row stays on top
                ' and is not sorted in with the data.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & VouchersCnt & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply
            End With
        Catch ex As Exception
            ' If any earlier step fails, the error texts in E:F are blanked here. Only cells whose
            ' whole value matches are replaced, and alerts are switched off so Excel does not show
            ' dialogs.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch
            End Try
        End Try

        ' The same #N/A and #REF! blanking runs again whether or not the main block failed. This
        ' guarantees unmatched lookups end up empty, and each replace ignores its own errors.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="#REF!", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try

        ' Leaves the cursor on A1 after every path.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

    End Sub

    ''' <summary>
    ''' Unticking fixed assets also unticks the additional option, so it cannot stay checked while
    ''' disabled.
    ''' </summary>
    Private Sub Chk_FixedAssets_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_FixedAssets.CheckedChanged
        If Chk_FixedAssets.Checked = True Then
            Chk_Additional4FixedAssets.Enabled = True
        Else
            Chk_Additional4FixedAssets.Enabled = False
            Chk_Additional4FixedAssets.Checked = False
        End If
    End Sub
End Class
