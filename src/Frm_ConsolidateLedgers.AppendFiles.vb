' Builds a consolidated worksheet by stacking the used range of each sheet named in
' GlobalVariable1.AppendSecTblList onto a new sheet from column B down, and writing each source
' sheet's name in column A at its block's first data row. Blank cells in column A are then filled
' downward so every row carries its sheet name. Column B's formats are copied into column A, the
' name cells are shaded and the layout is autofit. All steps work through Excel's active sheet and
' current selection, so each step relies on the one before it leaving the right sheet and cell
' selected.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub AppendFiles()
        ' The progress display is closed by EndProgressBar at the end of the method, which runs on
        ' success and after the outer Catch alike.
        WINCER_PF.processThread.Show("Loading Results...Please wait...")

        ' Ary_SelectedCells collects the column-A cells where each block's name is written; they
        ' are shaded near the end of the method.
        Ary_SelectedCells.Clear()

        Try

            ' The new sheet is inserted after the active sheet and becomes active, so every later
            ' ActiveSheet reference points at it until another sheet is selected.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

            Dim section As String = "AppendFiles"
            Dim Consolidated_Sheet_Name As String = GlobalVariable1.ListOfSheetNames(section)
            Globals.ThisAddIn.Application.ActiveSheet.Name = Consolidated_Sheet_Name


            ' Column A is set to text format so sheet names that look like numbers or dates are
            ' kept as typed; a failure here is ignored.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"

            For i As Integer = 0 To GlobalVariable1.AppendSecTblList.Count - 1 Step 1

                Ary_SelectedWorkSheetNames.Add(GlobalVariable1.AppendSecTblList(i).ToString())

            Next
            ' Tracks the consolidated sheet's last used row, so the next block is pasted at rows +
            ' 1.
            Dim rows As Integer = 0

            For i As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1

                Dim XL_WorkSheetName As String = Ary_SelectedWorkSheetNames(i).ToString()

                Globals.ThisAddIn.Application.Sheets(XL_WorkSheetName).select()

                ' UsedRange.Address has the form "$A$1:$F$20". Only the bottom-right corner is
                ' kept, as "F20". A single-cell address has no colon, so it is duplicated to give
                ' both ends. The copy always starts in column A, whatever column the used range
                ' begins in.
                Dim XL_Selected_Range As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                Dim arrData() As String = XL_Selected_Range.Split(":")
                If arrData.Length = 1 Then arrData = New String() {arrData(0), arrData(0)}
                arrData(1) = arrData(1).Replace("$", "")


                ' Only the first sheet contributes its header row 1; later sheets start at row 2
                ' so the header is not repeated.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & arrData(1)).Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & arrData(1)).Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(Consolidated_Sheet_Name).select()
                ' Pasting into column B leaves column A free for the sheet names.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(rows + 1)).select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' Example: the first sheet has 20 rows and pastes to B1:B20, with its name in A2
                ' below the header, so rows becomes 20. A second sheet with 10 rows pastes its
                ' rows 2 to 10 at B21:B29, and its name goes in A21.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(rows + 2)).Select()
                    Ary_SelectedCells.Add("A" & CStr(rows + 2))
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(rows + 1)).Select()
                    Ary_SelectedCells.Add("A" & CStr(rows + 1))
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = XL_WorkSheetName

                ' A1 always holds the header, so the used range starts at row 1 and this count
                ' equals the last used row.
                rows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()

                Try
                    Globals.ThisAddIn.Application.Sheets(XL_WorkSheetName).select()
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try

            Next


            Try

                Dim XL_BlankRange As String = Nothing
                Dim Range_With_Number_Format As String = Nothing

                Dim XL_MinRow As Integer = 1
                Dim XL_MaxRow As Integer = rows
                Dim XL_MaxColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count()

                XL_BlankRange = "WorkSheetName"
                Range_With_Number_Format = System.Text.RegularExpressions.Regex.Replace(XL_BlankRange, "[^A-Za-z0-9_]", "")

                Dim RangeToDelete As Excel.Range


                ' Application.Cells refers to the active sheet, so the consolidated sheet must be
                ' selected first. Column 1 runs from row 3 to the last row, because A1 is the
                ' header and A2 is always the first name.
                With Globals.ThisAddIn.Application.Worksheets(Consolidated_Sheet_Name).select
                    RangeToDelete =
                               Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, XL_MinRow), Globals.ThisAddIn.Application.Cells(XL_MaxRow, XL_MinRow))
                End With

                RangeToDelete.Select()

                Dim DelRange As String = Nothing

                ' Saves the number format of the top-left selected cell (A3) so it can be put back
                ' after formulas are written into the blanks.
                DelRange = CStr(Globals.ThisAddIn.Application.ActiveCell.NumberFormat)

                Dim XL_Selected_Cell_Value As String = Nothing
                Dim XL_Current_Blank_Cell As Excel.Range

                ' Cells holding an empty string are fully cleared so that SpecialCells treats them
                ' as blank later on.
                Try
                    For Each XL_Current_Blank_Cell In RangeToDelete
                        XL_Selected_Cell_Value = CStr(XL_Current_Blank_Cell.Value())

                        If XL_Selected_Cell_Value = "" Then
                            XL_Current_Blank_Cell.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try

                Dim XL_EmptyCellStartPoint As Integer = 1
                Dim xlcell As Excel.Range
                RangeToDelete.Select()
                Try
                    ' Finds the row of the first empty cell. Splitting "$A$5" on "$" gives "",
                    ' "A", "5", and index 2 is the row. If no cell is empty the value stays 1.
                    For Each xlcell In RangeToDelete
                        XL_Selected_Cell_Value = CStr(xlcell.Value())

                        If XL_Selected_Cell_Value = "" Then
                            XL_EmptyCellStartPoint = Split(xlcell.Address(), "$")(2)
                            Exit For
                        End If


                    Next
                Catch ex As Exception

                End Try

                With Globals.ThisAddIn.Application.Worksheets(Consolidated_Sheet_Name).select
                    RangeToDelete = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(XL_EmptyCellStartPoint, XL_MinRow), Globals.ThisAddIn.Application.Cells(XL_MaxRow, XL_MinRow))
                End With

                RangeToDelete.Select()

                Try
                    ' SpecialCells raises an error when there are no blanks; the Catch then skips
                    ' the rest of the fill.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Each blank becomes a reference to the cell above, and a run of blanks chains
                    ' downward. If A21 holds "Sheet2" and A22:A29 are blank, all of A22:A29 show
                    ' "Sheet2".
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With RangeToDelete
                        ' Writing the values back over themselves turns the formulas into static
                        ' text, so later edits or sorting cannot change them.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = DelRange
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception
            End Try

            Try


                ' Copies the data formatting in B2 to the whole name column A2:A{rows}.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rows).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, _
                                                        SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try
            ' The header format is copied to A1 outside any inner Try, so a failure here goes to
            ' the outer Catch.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, _
                                                    SkipBlanks:=False, Transpose:=False)

            Try

                ' Each block's first name cell gets a light tint of theme accent 1 so the start of
                ' each source block stands out.
                For I = 0 To Ary_SelectedCells.Count - 1
                    Dim CellList As String = Ary_SelectedCells(I).ToString()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(CellList).Select()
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

            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.Cells.Select() 'Select all cells in sheet
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Cells.Select() 'Select all cells in sheet
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            ' Column H is set to width 50 before rows are autofit, so row heights are worked out
            ' against that width.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").ColumnWidth = 50.0
            Globals.ThisAddIn.Application.Cells.EntireRow.AutoFit() 'AutoFitt All Rows
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
            ' Any error not caught by an inner Try shows its message and skips the remaining
            ' steps; the progress display is still closed below.
            MsgBox(ex.Message)
        End Try

        GlobalVariable1.EndProgressBar()

    End Sub

    Private Sub chk_Consolidate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_Consolidate.CheckedChanged

        ' The order-by group is shown only while the consolidate box is checked.
        If chk_Consolidate.Checked = True Then
            Grp_OrderBy.Visible = True
        ElseIf chk_Consolidate.Checked = False Then
            Grp_OrderBy.Visible = False
        End If
    End Sub

End Class
