' Merges the worksheets listed in Ary_SelectedWorkSheetNames into one new sheet of the active
' Excel workbook, using Office interop. Each source block is pasted into column B, and column A
' gets the name of the sheet it came from. Gaps in column A are then filled downward so every data
' row carries its sheet name, and the source sheets are deleted at the end. The caller must fill
' Ary_SelectedWorkSheetNames, ListOfSheetNames, EmptyStatus and CountOfStockItems first.
' Ary_SelectedCells is shared state, rebuilt here to record where each sheet's name was written.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.IO.File
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Consolidate Vouchers"
    Private Sub CombineAllSheetIntoOne()
        Call STartProgressBar()
        ' The list is rebuilt on each run because the shading step near the end colours exactly
        ' the cells recorded in it.
        Ary_SelectedCells.Clear()
        Try
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The first Add argument (Before) is omitted, so the new sheet goes right after the
            ' current one. Excel makes it the active sheet, which is why the following lines
            ' rename and write to ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SheetName))
            Dim TabName = "TV_StockOBCBWithCrZeroBal"
            Dim ActiveSheetName = "Vch_" & ListOfSheetNames(TabName)
            Globals.ThisAddIn.Application.ActiveSheet.name = ActiveSheetName
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Try
                ' When every stock item is flagged empty, the new sheet only gets a bold notice
                ' and the procedure ends. The progress bar is closed here because this path skips
                ' the final call.
                If (EmptyStatus.Count = CountOfStockItems) Then
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Call EndProgressBar()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            ' LnoRow holds the last used row of the merged sheet, so the next block is pasted one
            ' row below it.
            Dim LnoRow = 0
            For i = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim ActiveSheet = Ary_SelectedWorkSheetNames(i).ToString()
                ActiveSheet = ActiveSheet.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(ActiveSheet).Select()
                ' The address reads like "$A$1:$F$20", so the part after the colon without "$"
                ' gives "F20". The copy always starts at A1. A one-cell used range has no colon,
                ' so its address is doubled to give the same form.
                Dim Addressone As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                If Not Addressone.Contains(":") Then Addressone &= ":" & Addressone
                Dim connArrayspace() As String = Addressone.Split(":")
                connArrayspace(1) = connArrayspace(1).Replace("$", "")
                ' Only the first sheet keeps its header row. Later sheets start at A2, so a single
                ' header sits at the top of the merged sheet.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & connArrayspace(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & connArrayspace(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Select()
                ' Pasting into column B keeps column A free for the source sheet names.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LnoRow + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' Worked example: if the first sheet's used range is $A$1:$F$20, it lands at
                ' B1:G20, its name goes in A2 and LnoRow becomes 20. If the second sheet's range
                ' is $A$1:$D$10, A2:D10 lands at B21, its name goes in A21 and LnoRow becomes 29.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LnoRow + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & LnoRow + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LnoRow + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & LnoRow + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ActiveSheet
                ' The merged sheet's used range starts at A1 because of the header, so its row
                ' count equals its last used row.
                LnoRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.Sheets(ActiveSheet).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next
            Try
                Dim nr As String = Nothing
                ' StartingRow is used as a column index in Cells(row, column) below, so the ranges
                ' built from it stay in column A.
                Dim StartingRow = 1 : Dim EndRow As Integer = LnoRow
                Dim Col As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim strvalue = "WorkSheetName"
                Dim strName As String = System.Text.RegularExpressions.Regex.Replace(strvalue, "[^A-Za-z0-9_]", "")
                With Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select
                    ' The range starts at row 3. Row 1 is the header and row 2 already holds the
                    ' first sheet's name.
                    Dim rangeone As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, StartingRow), Globals.ThisAddIn.Application.Cells(EndRow, StartingRow))
                    rangeone.Select()
                    nr = Nothing
                    ' The number format is read from the first selected cell so it can be put back
                    ' on the filled cells later.
                    nr = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                    Dim cellone As Excel.Range
                    Dim nao As String = Nothing
                    Try
                        ' Cells whose value reads as empty are cleared so that SpecialCells can
                        ' find them as true blanks.
                        For Each cellone In rangeone
                            nao = cellone.Value
                            If nao = "" Then
                                cellone.Clear()
                            End If
                        Next cellone
                    Catch ex As Exception

                    End Try
                    Dim Startrow = 1
                    rangeone.Select()
                    Dim myCell As Microsoft.Office.Interop.Excel.Range
                    Try
                        For Each myCell In rangeone
                            nao = myCell.Value
                            If nao = "" Then
                                ' An address such as "$A$5" splits on "$" into "", "A" and "5", so
                                ' index 2 is the row. If no empty cell is found, Startrow stays 1.
                                Startrow = Split(myCell.Address, "$")(2)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    With Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select
                        Dim rangetwo As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(Startrow, StartingRow), Globals.ThisAddIn.Application.Cells(EndRow, StartingRow))
                        rangetwo.Select()
                        Try
                            ' SpecialCells raises an error when the range has no blanks. That
                            ' happens when each sheet filled only one row, and the Catch then
                            ' skips the whole fill.
                            Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            ' Each blank gets a formula pointing at the cell above. Chained blanks
                            ' resolve top-down, so every row in a block shows the name written at
                            ' its first row.
                            Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                            With rangetwo
                                ' Writing the values back over themselves turns the formulas into
                                ' fixed text. This keeps the names when the source sheets are
                                ' deleted later.
                                .value = .value
                            End With
                            Globals.ThisAddIn.Application.Selection.NumberFormat = nr
                            Globals.ThisAddIn.Application.Cells(1, 1).select
                        Catch ex As Exception

                        End Try
                    End With
                End With
            Catch ex As Exception

            End Try
            Try
                ' Column A takes on B2's formatting for its data rows, so the name column matches
                ' the pasted data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LnoRow & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteFormats, Excel.Constants.xlNone, False, False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try
            ' The header cell A1 takes on B1's formatting in the same way.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteFormats, Excel.Constants.xlNone, False, False)
            Try
                ' Only the cells recorded in Ary_SelectedCells are shaded, which marks the first
                ' row of each source sheet's block.
                For k = 0 To Ary_SelectedCells.Count - 1
                    Dim ColCell = Ary_SelectedCells(k).ToString()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColCell & "").Select
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception

            End Try
            Try
                ' The row count is read again because it is taken from the sheet as it stands
                ' after all the steps above.
                Dim RowCt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowCt & "").Select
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
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Try
                ' Turning off alerts stops Excel from asking for confirmation on each Delete. A
                ' failing delete ends this loop, and later sheets are not removed.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For j = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim WorkSheetName = Ary_SelectedWorkSheetNames(j).ToString().Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Delete()
                Next
                ' The merged sheet is selected again so it stays in view once the source sheets
                ' are removed.
                Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' The progress bar is closed whether the steps above succeeded or their errors were
        ' swallowed.
        Call EndProgressBar()
    End Sub
#End Region
End Class
