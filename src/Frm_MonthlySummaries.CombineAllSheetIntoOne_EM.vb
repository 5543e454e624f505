' Merges the used ranges of the sheets listed in Ary_SelectedWorkSheetNames into one new sheet,
' named through GlobalVariable1.ListOfSheetNames, and tags each block with its source sheet name
' in column A. The first sheet contributes its header row and later sheets only their data rows;
' each is pasted from column B, below the previous block. Blank label cells are then filled down
' from above, column A takes its formats from column B, and each block's first label cell,
' recorded in Ary_SelectedCells, is shaded and bolded. The source sheets are then deleted, and
' most stages sit in empty Catch blocks, so a failing stage is skipped silently.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    Private Sub CombineAllSheetIntoOne_EM()

        GlobalVariable1.STartProgressBar()

        Ary_SelectedCells.Clear()

        With Globals.ThisAddIn.Application

            Try

                Dim SheetToBeDuplicate As String = .ActiveSheet.Name
                ' Adding with the After argument places the new sheet right after the active sheet
                ' and makes it active, which is why the next steps rename and write to
                ' ActiveSheet.
                .ActiveWorkbook.Worksheets.Add(, .ActiveWorkbook.Sheets(SheetToBeDuplicate))

                Dim SheetName As String = "Inv_MonthlyReports"
                Dim ListName As String = GlobalVariable1.ListOfSheetNames(SheetName)

                .ActiveSheet.Name = ListName
                .Range("A1").Select()
                .ActiveCell.FormulaR1C1 = "WorkSheetName"

                ' Holds the combined sheet's used row count after each paste, so the next block is
                ' pasted starting at row + 1.
                Dim row As Integer = 0

                For k As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1

                    Dim SheetName_Import As String = Ary_SelectedWorkSheetNames(k).ToString
                    SheetName_Import = SheetName_Import.Replace("$", "")
                    .Sheets(SheetName_Import).Select()

                    Dim RangeAddress As String = .ActiveSheet.UsedRange.Address
                    ' The address has the form "$A$1:$F$20", so element 1 with "$" removed gives
                    ' the bottom-right cell, e.g. "F20". A single-cell used range has no colon, so
                    ' its address is doubled to give the same form.
                    If Not RangeAddress.Contains(":") Then RangeAddress &= ":" & RangeAddress
                    Dim RangeAddress_Array = RangeAddress.Split(":"c)
                    RangeAddress_Array(1) = RangeAddress_Array(1).Replace("$", "")

                    ' Example: a first sheet using A1:F20 is copied whole to B1:G20 and row
                    ' becomes 20; a second sheet using A1:F10 is copied as A2:F10 to B21:G29.
                    If k = 0 Then
                        .ActiveSheet.Range("A1" & ":" & RangeAddress_Array(1) & "").Select()
                    Else
                        .ActiveSheet.Range("A2" & ":" & RangeAddress_Array(1) & "").Select()
                    End If
                    .Selection.Copy()
                    .Sheets(ListName).Select()
                    .ActiveSheet.Range("B" & row + 1 & "").Select()
                    .ActiveSheet.Paste()
                    .CutCopyMode = 0
                    ' The first block's label goes in A2 because A1 holds the header; later blocks
                    ' are labelled on their first pasted row.
                    If k = 0 Then
                        .ActiveSheet.Range("A" & row + 2 & "").Select()
                        Ary_SelectedCells.Add("A" & row + 2 & "")
                    Else
                        .ActiveSheet.Range("A" & row + 1 & "").Select()
                        Ary_SelectedCells.Add("A" & row + 1 & "")
                    End If

                    ' Only the first row of each block gets the name; the cells below stay empty
                    ' until the fill-down further on.
                    .ActiveCell.FormulaR1C1 = SheetName_Import

                    ' Row count equals the last row here because A1 is filled, so the used range
                    ' starts at row 1.
                    row = .ActiveSheet.UsedRange.Rows.Count
                    Try
                        .Sheets(SheetName_Import).Select()
                        .Cells(1, 1).Select()
                    Catch ex As Exception

                    End Try

                Next

                Try
                    Dim InitialCell As String = Nothing
                    Dim FinalCell As String = Nothing

                    Dim Column As Integer = 1
                    Dim rowmax As Integer = row
                    Dim maxColCount As Integer = .ActiveSheet.UsedRange.Columns.Count

                    InitialCell = "WorkSheetName"
                    FinalCell = System.Text.RegularExpressions.Regex.Replace(InitialCell, "[^A-Za-z0-9_]", "")

                    .Worksheets(ListName).Select()
                    ' Column A from row 3 to the last combined row; selecting it makes A3 the
                    ' active cell, whose number format is saved below.
                    Dim range1 As Excel.Range = .Range(.Cells(3, Column), .Cells(rowmax, Column))

                    range1.Select()
                    Dim FnumberFrmt As String = Nothing
                    FnumberFrmt = .ActiveCell.NumberFormat

                    Dim CVal As String = Nothing
                    Try
                        ' Cells whose value reads as an empty string are cleared, so that the
                        ' blank-cell lookup later picks them up.
                        For Each cell As Excel.Range In range1
                            CVal = cell.Value()
                            If CVal = "" Then
                                cell.Clear()


                            End If

                        Next
                    Catch ex As Exception
                    End Try
                    Dim TopRow As Integer = 1
                    range1.Select()

                    Try
                        For Each cell As Excel.Range In range1


                            CVal = cell.Value

                            If CVal = "" Then
                                ' An address such as "$A$5" splits on "$" into "", "A" and "5", so
                                ' element 2 is the row number; TopRow stays 1 if no empty cell is
                                ' found.
                                TopRow = Strings.Split(cell.Address, "$")(2)

                                Exit For
                            End If

                        Next
                    Catch ex As Exception
                    End Try

                    .Worksheets(ListName).Select()

                    Dim range2 As Excel.Range = .Range(.Cells(TopRow, Column), .Cells(rowmax, Column))

                    range2.Select()

                    Try
                        ' If the range holds no blank cells, SpecialCells raises an error and the
                        ' Catch skips the rest of this block.
                        .Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                        .Selection.ClearContents()
                        ' Each blank gets the value of the cell above it, so labels run down their
                        ' block, e.g. a label in A21 repeats down to the row before the next
                        ' label.
                        .Selection.FormulaR1C1 = "=R[-1]C"
                        ' Writing the values back over themselves turns the fill-down formulas
                        ' into fixed text.
                        range2.Value = range2.Value

                        ' Applies the number format saved from A3 to the filled cells.
                        .Selection.NumberFormat = FnumberFrmt

                        .Cells(1, 1).select()

                    Catch ex As System.Exception
                    End Try

                Catch ex As Exception
                End Try

                ' Copies only B2's formatting onto the label column below the header.
                Try
                    .ActiveSheet.Range("B2").Select()
                    .Selection.Copy()
                    .ActiveSheet.Range("A2:A" & row & "").Select()
                    .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                    .CutCopyMode = 0
                Catch ex As Exception
                End Try

                ' Gives the A1 header the same formatting as the B1 header.
                .ActiveSheet.Range("B1").Select()
                .Selection.Copy()
                .ActiveSheet.Range("A1").Select()
                .Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Try
                    .ActiveSheet.Range("A2").Select()
                    ' Extends from A2 down to the last filled cell before the first gap, which
                    ' after the fill-down covers the whole label column.
                    .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlDown)).Select()
                    With .Selection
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
                    .Selection.Font.Bold = False

                    .ActiveSheet.Range("A2").Select()
                Catch ex As Exception
                End Try

                Try
                    ' Each recorded cell is the first label of one source block, so the shading
                    ' marks where each source sheet's rows begin.
                    For i As Integer = 0 To Ary_SelectedCells.Count - 1

                        Dim Cellrange As String = Ary_SelectedCells(i).ToString()

                        .ActiveSheet.Range(Cellrange).Select()

                        With .Selection.Interior
                            .Pattern = Excel.Constants.xlSolid
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                        .Selection.Font.Bold = True

                    Next
                Catch ex As Exception
                End Try

                .CutCopyMode = 0

                .ActiveSheet.Columns.AutoFit()
                .ActiveSheet.Range("A1").Select()

                Try
                    ' Turning alerts off stops Excel asking to confirm each sheet deletion.
                    .DisplayAlerts = False
                    For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1

                        Dim SheetName_Import As String = Ary_SelectedWorkSheetNames(i).ToString
                        SheetName_Import = SheetName_Import.Replace("$", "")
                        .Sheets(SheetName_Import).Delete()

                    Next
                    .Sheets(ListName).Select()
                Catch ex As Exception

                End Try

            Catch ex As Exception
            End Try

        End With

        ' Runs even after failures, since every exception above is caught inside the With block.
        GlobalVariable1.EndProgressBar()
    End Sub


End Class
