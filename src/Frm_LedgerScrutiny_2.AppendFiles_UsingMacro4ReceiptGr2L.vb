' Merges the payment and receipt worksheets listed in Ary_PaymentAndReceiptShtNames into one new
' worksheet through Excel interop, then cuts it down to the qualifying rows. Excel is driven by
' selecting sheets and ranges and then acting on the selection or active cell, so each step
' depends on what the step before left active. Source rows are stacked under one header from
' column B onward. Column A carries the name of the source sheet, filled down each block. Rows are
' then removed by column F and column G filters, and the result sheet's name is kept in
' CashInHandPymtRctShtName.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Design
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports WINCER_PF
Imports System.IO.Directory
Imports System.Text
Imports WINCER_PF.FileApi
Imports WINCER_PF.FileApiExtensions
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json.Linq
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Imports Mixpanel
Imports WINCER_GRD

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form


#Region "Append Files & Sheet Exist Check"
    ''' <summary>
    ''' The first entry of Ary_PaymentAndReceiptShtNames is treated as the summary sheet. Its header
    ''' row is kept and the new sheet is placed after it.
    ''' </summary>
    Private Sub AppendFiles_UsingMacro4ReceiptGr2L()
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select
        Dim WbCAATSummary As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        ' Ary_SelectedCells collects the label cell of each pasted block for shading later. It is
        ' cleared so that addresses from an earlier run are not shaded again.
        Ary_SelectedCells.Clear()

        Try
            ' Add is called with only the After argument, and the added sheet becomes active, so
            ' the lines that follow rename and fill it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(WbCAATSummary))
            Dim ShtNameStr = "CashRctGr2Lakh"
            Dim ActualSheetName = GlobalVariable1.ListOfSheetNames(ShtNameStr)
            Globals.ThisAddIn.Application.ActiveSheet.Name = ActualSheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"

            Dim Ary_tmpListOfSheets = New ArrayList
            ' The "$" added here is removed again at the start of the copy loop, so it does not
            ' change which sheet is read.
            Ary_tmpListOfSheets.Add(WbCAATSummary + "$")

            ' Index 0 is skipped because that sheet was already added as the first entry.
            For i As Integer = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If i = 0 Then
                    Continue For
                End If
                Ary_tmpListOfSheets.Add(Ary_PaymentAndReceiptShtNames(i).ToString)
            Next
            Dim NextIndexForPastingData = 0
            For cnt = 0 To Ary_tmpListOfSheets.Count - 1
                Dim SheetName = Ary_tmpListOfSheets(cnt).ToString
                SheetName = SheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(SheetName).Select
                ' UsedRange.Address has a form like "$A$1:$H$40", and the part after the colon
                ' gives the bottom-right corner. A single-cell used range has no colon, so that
                ' address is used as both corners.
                Dim ActualRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim SplitAddress As String() = ActualRange.Split(":"c)
                If SplitAddress.Length = 1 Then SplitAddress = New String() {ActualRange, ActualRange}
                SplitAddress(1) = SplitAddress(1).Replace("$", "")
                ' Only the first sheet is copied from row 1, so the merged sheet gets exactly one
                ' header row.
                If cnt = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & SplitAddress(1) & "").Select
                Else
                    ' A last used row below 2 means the sheet is empty or holds only a header.
                    ' That sheet is skipped, and no label is added for it.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & SplitAddress(1) & "").Select
                End If

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.Sheets(ActualSheetName).Select
                ' Pasting starts in column B so that column A stays free for the source sheet
                ' name.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & NextIndexForPastingData + 1 & "").Select
                Globals.ThisAddIn.Application.ActiveSheet.Paste
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' On the first block, row 1 is the header, so the label goes on the first data
                ' row, which is row 2.
                If cnt = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NextIndexForPastingData + 2 & "").Select
                    Ary_SelectedCells.Add("A" & NextIndexForPastingData + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NextIndexForPastingData + 1 & "").Select
                    Ary_SelectedCells.Add("A" & NextIndexForPastingData + 1 & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = SheetName
                ' The destination's used range starts at A1, so its row count equals the last
                ' filled row. Example: a first sheet of 10 rows fills B1:B10 and
                ' NextIndexForPastingData becomes 10. A second sheet with data in rows 2 to 6 is
                ' then pasted at B11 and labelled in A11, which gives 15.
                NextIndexForPastingData = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    ' Returns the source sheet's selection to A1. Any error from this is ignored.
                    Globals.ThisAddIn.Application.Sheets(SheetName).Select
                    Globals.ThisAddIn.Application.Cells(1, 1).Select
                Catch ex As Exception

                End Try
            Next

            Try
                Dim OriginalColHead As String = Nothing
                Dim ColHead As String = Nothing
                Dim ColumnNumber = 1
                Dim TotalRows = NextIndexForPastingData
                Dim TotalColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                OriginalColHead = "CorrLedgerName"

                ColHead = System.Text.RegularExpressions.Regex.Replace(OriginalColHead, "[^A-Za-z0-9_]", "")

                Dim ExtractedCells As Excel.Range

                With Globals.ThisAddIn.Application.Worksheets(ActualSheetName).Select
                    ' The range starts at row 3 because A1 holds the header and A2 already holds
                    ' the first label.
                    ExtractedCells = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, ColumnNumber), Globals.ThisAddIn.Application.Cells(TotalRows, ColumnNumber))
                End With
                ExtractedCells.Select()
                Dim ColLT_NumberFormat As String = Nothing
                ' Keeps the number format of the active cell so it can be reapplied after the
                ' fill-down.
                ColLT_NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim cellContent As String = Nothing
                Try
                    ' Cells whose value reads as empty text are cleared, so that SpecialCells
                    ' counts them as blank below.
                    For Each r As Excel.Range In ExtractedCells
                        cellContent = CStr(r.Value(Missing.Value))
                        If cellContent = "" Then
                            r.Clear()
                        End If
                    Next
                Catch ex As Exception
                End Try


                Dim NextIndexForBlanksData = 1

                ExtractedCells.Select()

                'Finding Null/Blank values
                Try
                    For Each r As Excel.Range In ExtractedCells
                        cellContent = CStr(r.Value(Missing.Value))
                        If cellContent = "" Then
                            ' An address such as "$A$7" splits on "$" into "", "A" and "7", so
                            ' index 2 is the row. If no cell is blank, the value stays 1.
                            NextIndexForBlanksData = Split(r.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try


                Dim ExtractedCells1 As Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(ActualSheetName).Select
                    ExtractedCells1 = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(NextIndexForBlanksData, ColumnNumber), Globals.ThisAddIn.Application.Cells(TotalRows, ColumnNumber))
                End With
                ExtractedCells1.Select()
                Try
                    ' SpecialCells raises an error when the range has no blanks. The catch then
                    ' skips the whole fill-down.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select

                    Globals.ThisAddIn.Application.Selection.ClearContents
                    ' In R1C1 notation, "=R[-1]C" points to the cell directly above, and the chain
                    ' carries each label down. Example: if A2 is "Receipts", A3 to A10 are blank
                    ' and A11 holds the next label, then rows 3 to 10 all show "Receipts".
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Formulas are turned into plain values. Without this, the later row deletions
                    ' would break the references to the rows above.
                    ExtractedCells1.Value = ExtractedCells1.Value(Missing.Value)
                    ' Apply the original number format
                    Globals.ThisAddIn.Application.Selection.NumberFormat = ColLT_NumberFormat


                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            Try
                ' Copies B2's formatting over every label cell, and then B1's formatting onto the
                ' A1 header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & NextIndexForPastingData & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Try
                ' Each recorded label cell, one per pasted block, gets a light Accent 1 theme fill
                ' that marks where a block starts.
                For iCnt = 0 To Ary_SelectedCells.Count - 1
                    Dim TempSelectedCell = Ary_SelectedCells(iCnt).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & TempSelectedCell & "").Select
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
            ' A failure anywhere in the merge ends the method. Filtering is then skipped and
            ' CashInHandPymtRctShtName is not set.
            Exit Sub
        End Try
        Try
            Dim TotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Column A is reset to left, top and unwrapped alignment, because it picked up the
            ' pasted formatting of column B.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & TotalRows & "").Select
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .VerticalAlignment = Excel.Constants.xlTop
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Turns on AutoFilter for the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception

        End Try


        Try
            ' Turning off alerts suppresses Excel's confirmation prompts during the deletions that
            ' follow.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' After column H is deleted, the next column moves into H. The Replace then removes
            ' every "-" character inside that column's cells.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception

        End Try
        Try
            Dim GTZRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & GTZRows & "").Select
            ' Field 6 is column F of A:H, and "<>" shows only non-blank cells. Deleting the
            ' selected rows while the filter is on removes the visible rows, so every row with a
            ' value in F is dropped.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:" & "$H$" & GTZRows & "").AutoFilter(Field:=6, Criteria1:="<>", Operator:=XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the criteria so that the next row count and filter see all
            ' remaining rows.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

            Dim LTZRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LTZRows & "").Select
            ' Field 7 is column G, and rows whose amount is below 200000 are deleted. The rows
            ' left have a blank F and a G of at least 200000.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:" & "$H$" & LTZRows & "").AutoFilter(Field:=7, Criteria1:="<200000", Operator:=XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception

        End Try


        Try
            ' Runs on the filtered sheet, and any error it raises is ignored.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' Stores the name of whichever sheet is active after CheckRecordsAvailableOrNot returns.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

    End Sub
#End Region

End Class
