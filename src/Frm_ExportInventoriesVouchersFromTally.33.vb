Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Windows
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Text
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Merges every sheet in Ary_SelectedWorkSheetNames into one new sheet. Column A holds each
    ''' block's source sheet name and the copied data starts in column B. Every error is swallowed,
    ''' so the progress bar is always closed at the end.
    ''' </summary>
    Private Sub CombineAllSheetIntoOne_EM()
        GlobalVariable1.STartProgressBar()

        ' This list holds the first cell of each block, used later for highlighting. Clearing it
        ' keeps addresses from an earlier run from being highlighted again.
        Ary_SelectedCells.Clear()
        Try
            '*************** INSERT A NEW SHEET AFTER THE ACTIVE SHEET *****************
            Dim ActualSheetName As String
            ActualSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The second argument is After, so the new sheet lands right after the active sheet
            ' and becomes the active one. That is why the next lines rename and write into
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActualSheetName))
            Dim SheetName As String
            SheetName = GlobalVariable1.ListOfSheetNames("Inv_MonthlyReports")
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim RowNext As Integer = 0

            For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim WorkSheetName As String = Ary_SelectedWorkSheetNames(i).ToString
                WorkSheetName = WorkSheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(WorkSheetName).Select()
                Dim str_Address As String
                str_Address = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim Ary_Address() As String

                ' An address such as "$A$1:$H$40" splits into two parts, and part 1 gives the
                ' bottom-right cell "H40". The copy below always starts at column A regardless of
                ' where the used range begins.
                Ary_Address = str_Address.Split(":")
                Ary_Address(1) = Ary_Address(1).Replace("$", "")

                '*************** SELECT THE ENTIRE SHEET AND COPY *****************
                If i = 0 Then
                    ' Only the first sheet contributes its header row, so the combined sheet has a
                    ' single header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & Ary_Address(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Ary_Address(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                '*************** SELECT THE NEXT FREE CELL IN COLUMN B OF THE COMBINED SHEET *****************
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & RowNext + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' In the first block row 1 is the header, so its tag goes one row lower. For
                ' example, a 40-row first sheet fills B1:H40 and is tagged in A2, and the next
                ' block starts at B41 and is tagged in A41.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowNext + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & RowNext + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RowNext + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & RowNext + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = WorkSheetName

                ' The used range starts at A1, so its row count equals the last used row.
                RowNext = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next

            Try
                Dim ArrayHeader As String = Nothing
                Dim str_ReplaceValue As String = Nothing
                Dim MaxColCount As Integer = 1
                Dim MaxRowCount As Integer = RowNext
                '*************** COUNT THE TOTAL COLUMNS IN THE COMBINED SHEET *****************
                Dim MaxColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                ArrayHeader = "WorkSheetName"
                str_ReplaceValue = System.Text.RegularExpressions.Regex.Replace(ArrayHeader, "[^A-Za-z0-9_]", "")

                Dim AllDeleteRow As Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    ' Column A from row 3 down to the last row. Row 1 is the header and row 2
                    ' holds the first tag.
                    AllDeleteRow = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, MaxColCount), Globals.ThisAddIn.Application.Cells(MaxRowCount, MaxColCount))
                End With

                AllDeleteRow.Select()

                Dim NumberFormat As String = Nothing
                NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim CheckBlank As String = Nothing

                Try
                    ' Empty-string cells are cleared so SpecialCells(xlCellTypeBlanks) treats them
                    ' as blank.
                    For Each DeleteRowCells As Excel.Range In AllDeleteRow
                        CheckBlank = DeleteRowCells.Value
                        If CheckBlank = "" Then
                            DeleteRowCells.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try

                Dim Header_Position_In_the_Loop1 As Integer = 1
                AllDeleteRow.Select()

                Try
                    For Each cell As Excel.Range In AllDeleteRow
                        CheckBlank = cell.Value
                        If CheckBlank = "" Then
                            ' "$A$7" splits into "", "A" and "7", so index 2 is the row of the
                            ' first blank cell.
                            Header_Position_In_the_Loop1 = Split(cell.Address, "$")(2)
                            Exit For
                        End If
                    Next

                Catch ex As Exception

                End Try

                Dim FoundCell_Value As Excel.Range
                With Globals.ThisAddIn.Application.Worksheets(SheetName).Select
                    FoundCell_Value = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(Header_Position_In_the_Loop1, MaxColCount), Globals.ThisAddIn.Application.Cells(MaxRowCount, MaxColCount))
                End With
                FoundCell_Value.Select()
                Try
                    ' SpecialCells throws when there are no blanks, and the Catch then skips the
                    ' fill. The formula R[-1]C copies the tag down through each run of blanks.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With FoundCell_Value
                        ' This turns the fill formulas into fixed values so the tags no longer
                        ' depend on the cells above them.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormat
                    'Find Blank Cell Value Replace with previous
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try

            '3. Copy the formats of the second column to the first column
            Try
                ' Column A takes the body formatting of column B, rows 2 to RowNext.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowNext & "").Select()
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
                ' After the fill, End(xlDown) from A2 reaches the last tagged row.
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

                Globals.ThisAddIn.Application.Selection.Font.Bold = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Catch ex As Exception

            End Try

            '4. Highlight the first cell of each copied sheet's block

            Try
                ' This runs after the alignment step, which set Bold to False, so the block-start
                ' tags end up bold.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim CellString As String = Ary_SelectedCells(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(CellString & "").Select()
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

            '5. Clear the copy mode
            Globals.ThisAddIn.Application.CutCopyMode = False

            '6. Autofit Column
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try
                ' This suppresses Excel's confirmation prompt on each sheet deletion.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim WorkSheetName As String = Ary_SelectedWorkSheetNames(i).ToString
                    Globals.ThisAddIn.Application.Sheets(WorkSheetName).Delete()
                Next
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        GlobalVariable1.EndProgressBar()
    End Sub
End Class
