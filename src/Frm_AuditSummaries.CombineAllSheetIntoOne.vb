' Merges the worksheets listed in Ary_SelectedWorkSheetNames into one new sheet placed after the
' active sheet, labels every row with the name of the sheet it came from, and then deletes the
' source sheets. Data moves through the clipboard: each sheet's used range is pasted from column B
' downward, and only the first sheet keeps its header row. Ary_SelectedCells is cleared at the
' start and collects the first label cell of each block, so those cells can be highlighted once
' the labels are filled down. Each stage sits in its own Try with an empty Catch, so a failing
' stage is skipped and the later stages still run.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form


    Private Sub CombineAllSheetIntoOne()
        GlobalVariable1.STartProgressBar()
        Ary_SelectedCells.Clear()
        Try
            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Add with After makes the new sheet the active one, and the rename on the following
            ' lines depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActiveSheetName))
            Dim DB_CntrlTbl_Name As String = "DB_Extract"
            Dim NewSheetName As String = "Vch_" & GlobalVariable1.ListOfSheetNames(DB_CntrlTbl_Name)
            Globals.ThisAddIn.Application.ActiveSheet.name = NewSheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Column A of the combined sheet holds the source sheet label, and A1 is its header.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            ' rowl holds the last used row of the combined sheet; it is 0 before the first paste,
            ' so the first block lands at row 1.
            Dim rowl As Integer = 0
            For i = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim CurrentSheetName As String = Ary_SelectedWorkSheetNames(i).ToString
                ' '$' characters are removed from the stored name before the sheet is looked up by
                ' that name.
                CurrentSheetName = CurrentSheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(CurrentSheetName).Select()
                Dim Address As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' Expects a multi-cell used range such as "$A$1:$F$20", which gives ary(1) =
                ' "F20". A single-cell range has no colon, so its one address is used as both
                ' ends.
                Dim ary() As String = Address.Split(":"c)
                If ary.Length = 1 Then ary = New String() {ary(0), ary(0)}
                ary(1) = ary(1).Replace("$", "")
                ' The copy always starts in column A and ends at the used range's bottom-right
                ' cell. The first sheet includes its header row and the later sheets start at row
                ' 2.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & ary(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & ary(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(NewSheetName).Select()
                ' Example: Sheet1 with A1:F20 is pasted at B1 and fills rows 1–20, so rowl becomes
                ' 20. Sheet2 with A1:F10 then has A2:F10 pasted at B21, filling rows 21–29.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & rowl + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' The label goes on the block's first data row. For the first sheet that is row 2,
                ' because row 1 holds its pasted header. For a later sheet it is the block's first
                ' pasted row.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowl + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & rowl + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowl + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & rowl + 1 & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CurrentSheetName
                ' The used range starts at A1, so its row count equals the last used row and gives
                ' the next paste position.
                rowl = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                Try
                    ' The source sheet's selection is reset to A1, and any failure here is
                    ' ignored.
                    Globals.ThisAddIn.Application.Sheets(CurrentSheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next
            Try


                ' rowNo is passed as the column argument of Cells(row, column), so the ranges
                ' below lie in column A. iStartrowNo is the last combined row.
                Dim sALESdOCLASTRow As String = Nothing, sUsedRangeString As String = Nothing, rowNo As Integer = 1, iStartrowNo As Integer = rowl, lastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count()
                sALESdOCLASTRow = "WorkSheetName"
                sUsedRangeString = Regex.Replace(sALESdOCLASTRow, "[^A-Za-z0-9_]", "")
                Dim ws As Object = Globals.ThisAddIn.Application.Worksheets(NewSheetName).Select
                With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, rowNo), Globals.ThisAddIn.Application.Cells(iStartrowNo, rowNo))
                    ws = Nothing
                    .Select()
                    Dim NumberFormat As String = Nothing
                    ' After .Select the active cell is A3. Its number format is captured before
                    ' the blank cells are cleared and is reapplied after the fill.
                    NumberFormat = CStr(Globals.ThisAddIn.Application.ActiveCell.NumberFormat)
                    Dim ss As String = Nothing
                    Try
                        For Each cel As Excel.Range In .Cells
                            ss = cel.Value
                            ' An empty cell's Value converts to "", so blank label cells have both
                            ' their contents and their formats cleared.
                            If ss = "" Then
                                cel.Clear()
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    Dim FirstRow As Integer = 1
                    .Select()
                    Try
                        For Each cel As Excel.Range In .Cells
                            ss = cel.Value
                            If ss = "" Then
                                ' An address such as "$A$7" splits on "$" into "", "A" and "7", so
                                ' index 2 is the row. FirstRow stays 1 when no blank is found.
                                FirstRow = Split(cel.Address(), "$")(2)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    Dim ws_1 As Object = Globals.ThisAddIn.Application.Worksheets(NewSheetName).Select
                    With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(FirstRow, rowNo), Globals.ThisAddIn.Application.Cells(iStartrowNo, rowNo))
                        ws_1 = Nothing
                        .Select()
                        Try
                            ' SpecialCells raises an error when the range has no blank cells. The
                            ' Catch then skips the fill and the format steps.
                            Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            ' Each blank cell gets a formula pointing to the cell above, so a
                            ' label repeats down to the next one. For example, A3:A20 take
                            ' "Sheet1" from A2 and A21 starts "Sheet2".
                            Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                            ' This replaces the formulas with their results, so the labels become
                            ' constant text.
                            .Value = .Value
                            Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormat
                            Globals.ThisAddIn.Application.Cells(1, 1).select()

                        Catch ex As Exception

                        End Try
                    End With
                End With
            Catch ex As Exception

            End Try
            Try
                ' The label column takes the formats of B2 for rows 2 to rowl and of B1 for the
                ' header, so it matches the pasted data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowl & "").Select()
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

                ' After the fill-down column A is contiguous, so End(xlDown) from A2 reaches the
                ' last labelled row.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                    .Select()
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
                    Globals.ThisAddIn.Application.Selection.Font.Bold = False

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                End With
            Catch ex As Exception

            End Try
            Try
                ' Each recorded block-start cell gets a light accent fill and bold text, marking
                ' where one source sheet's rows begin.
                For i = 0 To Ary_SelectedCells.Count - 1
                    Dim vlauue As String = Ary_SelectedCells(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(If(vlauue, "")).Select()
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
                ' Alerts are turned off so that Delete runs without Excel asking for confirmation
                ' for each sheet.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For i = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim CurrentSheetName As String = Ary_SelectedWorkSheetNames(i).ToString
                    CurrentSheetName = CurrentSheetName.Replace("$", "")
                    ' The source sheets are deleted only after all of their content has been
                    ' copied, labelled and formatted on the combined sheet.
                    Globals.ThisAddIn.Application.Sheets(CurrentSheetName).Delete()
                Next
                Globals.ThisAddIn.Application.Sheets(NewSheetName).Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' This runs after the outer Try, so the progress bar is ended even when a stage failed and
        ' was skipped.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
