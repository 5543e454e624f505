' Merges every worksheet listed in Ary_SelectedWorkSheetNames into one new sheet placed after the
' active sheet. Their used ranges are stacked under a single header row, from column B onward.
' Column A gets each source sheet's name at the start of its block, and the blanks below each name
' are then filled with it, so every data row carries its source. Label addresses are collected in
' Ary_SelectedCells during the copy loop and read back later to highlight them. The source sheets
' are then deleted and a filter is added; failures are swallowed and the progress bar is still
' ended.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.NetworkInformation
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports vb = Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Imports System.Management
Imports Mixpanel
Imports System.Net.Mail
Imports Microsoft.Win32.TaskScheduler
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "Summary Values , Customer and ItemWise"

    Private Sub CombineAllSheetIntoOne_EM()
        STartProgressBar()
        ' Ary_SelectedCells is refilled by the copy loop and read by the highlighting step, so
        ' leftover addresses from an earlier run would otherwise be highlighted too.
        Ary_SelectedCells.Clear()
        Try
            Dim ParentSheetName As String
            ParentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The first argument (Before) is omitted, so the new sheet goes after the active sheet
            ' and becomes active itself, which the rename on the ActiveSheet relies on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ParentSheetName))
            Dim ReportName As String = "MthlySummaryInvtTransStkItems"
            Dim SheetName As String = "Vch_" & ListOfSheetNames(ReportName)
            Globals.ThisAddIn.Application.ActiveSheet.name = SheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Filling A1 makes the combined sheet's used range start at row 1, so
            ' UsedRange.Rows.Count later equals the last filled row.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim TempRange As String
            Dim RowIndex As Integer = 0
            For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim SheetNameCopy As String = Ary_SelectedWorkSheetNames(i).ToString()
                ' Each listed name has its "$" characters removed before being used as a sheet
                ' name; the deletion step does the same.
                SheetNameCopy = SheetNameCopy.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(SheetNameCopy).Select()
                Dim strRangeAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim AddressList() As String
                ' UsedRange.Address looks like "$A$1:$F$20", so index 1 holds the bottom-right
                ' cell, "F20" once the "$" signs are removed. A used range of one cell has no ":",
                ' so its one address is used as both ends.
                AddressList = strRangeAddress.Split(CChar(":"))
                If AddressList.Length = 1 Then AddressList = New String() {AddressList(0), AddressList(0)}
                AddressList(1) = AddressList(1).Replace("$", "")
                ' Only the first sheet contributes its header row; later sheets start at row 2 so
                ' headers are not repeated in the stack.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & AddressList(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & AddressList(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                ' Pasting at column B, row RowIndex + 1, puts each block directly below the
                ' previous one and keeps column A free for labels.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & RowIndex + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' For the first sheet the block's top row is the header, so its label goes one row
                ' lower (RowIndex 0 gives A2). Later blocks start with data, so RowIndex 10 gives
                ' A11.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowIndex + 2 & "").Select()
                    Ary_SelectedCells.Add("A" + (+RowIndex + 2).ToString + "" & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowIndex + 1 & "").Select()
                    Ary_SelectedCells.Add("A" + (+RowIndex + 1).ToString + "" & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = SheetNameCopy
                ' With A1 filled, this is the last filled row. For example, a first sheet with a
                ' header and 9 data rows leaves RowIndex at 10.
                RowIndex = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' The source sheet's selection is reset to A1 in its own Try, so a failure here
                ' does not end the loop.
                Try
                    Globals.ThisAddIn.Application.Sheets(SheetNameCopy).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try
            Next
            Try
                Dim StartRow As String = Nothing
                Dim Col As String = Nothing
                Dim StartCol As Integer
                StartCol = 1
                Dim EndRow As Integer = RowIndex
                Dim EndCol As Integer
                EndCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                StartRow = "WorkSheetName"

                Col = Regex.Replace(StartRow, "[^A-Za-z0-9_]", "")

                Dim SelectConsolidatedSheet = Globals.ThisAddIn.Application.Worksheets("" & SheetName & "").Select
                ' Column A from row 3 to the last row; row 2 always holds the first label and
                ' needs no filling.
                Dim xlRange As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, StartCol), Globals.ThisAddIn.Application.Cells(EndRow, StartCol))
                SelectConsolidatedSheet = Nothing
                xlRange.Select()
                Dim CellFormatType As String = Nothing
                ' After the selection, the active cell is A3; its number format is kept and
                ' reapplied to the filled cells later.
                CellFormatType = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim TransVal As String = Nothing
                Try
                    ' A cell whose value is Nothing also compares equal to "" in Visual Basic.
                    ' Such cells are fully cleared so that the blank-cell search below finds them.
                    For Each cell As Excel.Range In xlRange
                        TransVal = cell.Value
                        If TransVal = "" Then
                            cell.Clear()
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim LastRow As Integer = 1
                xlRange.Select()
                Try
                    For Each cell As Excel.Range In xlRange
                        TransVal = cell.Value
                        If TransVal = "" Then
                            ' An address such as "$A$7" splits into "", "A" and "7", so index 2 is
                            ' the row number. If no empty cell is found, LastRow stays 1.
                            LastRow = Split(cell.Address(), "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim SelectConsolidatedSheet_New = Globals.ThisAddIn.Application.Worksheets("" & SheetName & "").Select
                Dim xlRange_New As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(LastRow, StartCol), Globals.ThisAddIn.Application.Cells(EndRow, StartCol))
                SelectConsolidatedSheet_New = Nothing
                xlRange_New.Select()
                Try
                    ' Each blank gets =R[-1]C, a reference to the cell above, so a label repeats
                    ' down to the next label. With labels in A2 and A11, cells A3 to A10 show the
                    ' first sheet's name. If there are no blanks, SpecialCells raises and the fill
                    ' is skipped.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Assigning the range's values back to itself turns the fill formulas into
                    ' plain text, so the labels stay after the source sheets are deleted.
                    xlRange_New.Value = xlRange_New.Value
                    Globals.ThisAddIn.Application.Selection.NumberFormat = CellFormatType
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                ' B2 is the first data cell, so column A's labels take the data's formatting; B1
                ' is copied to A1 the same way for the header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowIndex & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' End(xlDown) from A2 runs to the last contiguous filled cell, which after the
                ' fill-down is the whole label column.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                ' Bold is cleared here before the label highlighting below, so the highlighted
                ' label cells keep their bold.
                Globals.ThisAddIn.Application.Selection.Font.Bold = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
            Try
                ' Only the cells recorded in the copy loop, one per source sheet, get the accent
                ' fill and bold text.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim RangeName As String = Ary_SelectedCells(i).ToString()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & RangeName & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' DisplayAlerts set to False stops Excel asking for confirmation on each delete.
                ' Because the whole loop is in one Try, a failed delete skips the remaining sheets
                ' and the reselect.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim SheetNameToDelete As String = Ary_SelectedWorkSheetNames(i).ToString().Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(SheetNameToDelete).Delete()
                Next
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter from A1 adds filter buttons to the header row of the combined block.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch EX As Exception

        End Try
        ' The outer Catch swallows every exception, so the progress bar is ended after both
        ' success and failure.
        EndProgressBar()
    End Sub



#End Region



End Class
