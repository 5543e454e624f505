' Combines a cash sheet and further payment or receipt sheets into one new worksheet, then cuts
' that list down with filters. The first name in Ary_PaymentAndReceiptShtNames is the cash sheet,
' copied with its header row, and the other sheets are appended below it without headers. Each
' block is shifted to start in column B, and its source sheet name is written in column A and
' filled down to every row of that block. The label cells collected in Ary_SelectedCells are
' shaded, and then AutoFilter passes delete rows by columns F and G. CheckRecordsAvailableOrNot
' runs last, and the active sheet's name is stored in CashInHandPymtRctShtName.
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    Private Sub AppendFiles_UsingMacro4Payment()
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select()

        Dim CashInHandShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        ' Cleared here so that the shading loop further down colours only the label cells recorded
        ' in this run.
        Ary_SelectedCells.Clear()

        Try
            ' The sheet passed as the second argument (After) puts the new sheet right after the
            ' cash sheet, and Add makes it active, so the rename and the A1 header below apply to
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(CashInHandShtName))
            Dim ColumnName As String = "CashPymtGr10000"
            Dim sname As String = GlobalVariable1.ListOfSheetNames(ColumnName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = sname
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"
            Dim Ary_Sheets As ArrayList = New ArrayList
            ' The "$" suffix is stripped again inside the loop, so this entry and the plain names
            ' are handled the same way; index 0 is skipped below because it is already added here.
            Ary_Sheets.Add(CashInHandShtName & "$")
            For i As Integer = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If i = 0 Then Continue For
                Ary_Sheets.Add(Ary_PaymentAndReceiptShtNames(i).ToString)
            Next i

            Dim CountofRowsused As Integer = 0
            For i As Integer = 0 To Ary_Sheets.Count - 1
                Dim SheetName As String = Ary_Sheets(i).ToString
                SheetName = SheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                Dim Address As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                ' An address such as "$A$1:$H$50" splits into two corners, while a one-cell used
                ' range such as "$A$1" has no colon and is doubled, so ar(1) always ends up as the
                ' bottom-right cell, for example "H50".
                Dim ar() As String = Address.Split(":")
                If ar.Length = 1 Then ar = New String() {ar(0), ar(0)}
                ar(1) = ar(1).Replace("$", "")
                ' The first sheet is copied from A1 so that its header becomes the list header;
                ' later sheets start at A2 to leave their headers out.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & ar(1) & "").Select()
                Else
                    ' The last used row is the first row plus the row count minus 1, and a value
                    ' below 2 means the sheet has no data rows, so it gets no block and no label.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & ar(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(sname).Select()
                ' Each block lands in column B one row below the previous block, which leaves
                ' column A free for the sheet-name labels.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CountofRowsused + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' The first label goes in A2 because row 1 holds the header and A1 holds
                ' "CorrLedgerName"; every later label sits on the first pasted row of its block.
                If i = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CountofRowsused + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & CountofRowsused + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CountofRowsused + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & CountofRowsused + 1 & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = SheetName

                ' The summary sheet's used range starts at A1, so this count is its last used row
                ' and the next paste offset. For example, a cash sheet of A1:H50 fills B1:I50 with
                ' count 50, and a second sheet of A1:H20 pastes 19 rows into B51:I69, labelled at
                ' A51, with count 69.
                CountofRowsused = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    ' Returns to the source sheet only to leave A1 selected there, and a failure
                    ' here is ignored.
                    Globals.ThisAddIn.Application.Sheets(SheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next i
            Try
                Dim CorrLedgerName As String = Nothing
                Dim RmvalstrFrmhdr As String = Nothing
                Dim ColumnHeaderStartCount As Integer = 1
                Dim ColumnMaxCount As Integer = CountofRowsused
                Dim RowMaxCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                CorrLedgerName = "CorrLedgerName"
                RmvalstrFrmhdr = System.Text.RegularExpressions.Regex.Replace(CorrLedgerName, "[^A-Za-z0-9_]", "")

                Globals.ThisAddIn.Application.Worksheets(sname).Select()
                ' Runs from A3 to the last list row, because A2 always holds the first label.
                With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, ColumnHeaderStartCount), Globals.ThisAddIn.Application.Cells(ColumnMaxCount, ColumnHeaderStartCount))
                    .Select()
                    Dim NumberFormat As String = Nothing
                    ' After the Select, the active cell is A3, and its number format is applied
                    ' again after the fill-down.
                    NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                    Dim tempLedgerName As String = Nothing
                    Try
                        For Each c As Microsoft.Office.Interop.Excel.Range In .Cells
                            tempLedgerName = c.Value
                            ' An empty cell's Value is Nothing, which VB treats as equal to "", so
                            ' empty cells are cleared of formats as well as contents.
                            If tempLedgerName = "" Then
                                c.Clear()
                            End If
                        Next c
                    Catch ex As Exception

                    End Try

                    Dim CountSplitvalue As Integer = 1
                    .Select()
                    Try
                        For Each c As Microsoft.Office.Interop.Excel.Range In .Cells
                            tempLedgerName = c.Value
                            If tempLedgerName = "" Then
                                ' An address such as "$A$7" splits on "$" into "", "A" and "7", so
                                ' item 2 is the row of the first blank cell; the value stays 1
                                ' when no cell is blank.
                                CountSplitvalue = CInt(Split(c.Address, "$")(2))
                                Exit For
                            End If
                        Next c
                    Catch ex As Exception

                    End Try
                    With Globals.ThisAddIn.Application.Worksheets(sname).Select()
                        With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(CountSplitvalue, ColumnHeaderStartCount), Globals.ThisAddIn.Application.Cells(ColumnMaxCount, ColumnHeaderStartCount))
                            .Select()
                            Try
                                ' SpecialCells raises an error when the range has no blanks, and
                                ' the Catch below then skips the fill-down.
                                Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                ' Each blank cell gets a relative reference to the cell above it,
                                ' so a run of blanks repeats the nearest label above it down to
                                ' the next label.
                                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                                ' Turns the formulas into fixed values, so the labels keep their
                                ' text when rows are deleted later.
                                .Value = .Value
                                Globals.ThisAddIn.Application.Selection.NumberFormat = NumberFormat

                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                            Catch ex As Exception

                            End Try
                        End With
                    End With
                End With

            Catch EX As Exception
            End Try

            Try
                ' Copies the formats of B2, and then of B1 for A1, onto column A, so the labels
                ' look like the pasted data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CountofRowsused & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)


            Try
                ' Shades each recorded label cell with a light accent-1 tint to mark where each
                ' source sheet's block begins.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & Ary_SelectedCells(i).ToString & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Constants.xlSolid
                        .PatternColorIndex = Constants.xlAutomatic
                        .ThemeColor = XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next i
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' Any error in the building steps shows its message and leaves the sub, so the filter
            ' and delete steps never run on a half-built sheet.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' The row count is read again here because the steps above may have cleared cells.
            Dim CountofRowsused As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CountofRowsused & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlLeft
                .VerticalAlignment = Constants.xlTop
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try


        Try
            ' Turned off so that Excel shows no prompts during the column delete and the replace.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Deleting H moves the former column I, which holds the source sheets' column H, into
            ' H, so the Replace acts on that data.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            ' With a partial match, every "-" inside a cell is removed, not only cells that
            ' contain nothing but "-".
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        Try
            Dim CountofRowsused As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CountofRowsused & "").Select()
            ' Rows 2 to the last row are selected before filtering, so the delete removes only the
            ' rows still visible: those with column F (Debit) not blank, as a cash payment is the
            ' cash ledger's credit. Row 1 keeps the headers.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & CountofRowsused & "").AutoFilter(Field:=6, Criteria1:="<>", Operator:=XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData

            ' The used range shrinks after the first delete, so the filter bounds are read again.
            ' For example, 69 rows with 40 deleted leaves 29.
            Dim CountofRowsusedAfterFilter As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CountofRowsusedAfterFilter & "").Select()
            ' The same steps then delete the rows whose column G is below 10000.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & CountofRowsusedAfterFilter & "").AutoFilter(Field:=7, Criteria1:="<10000", Operator:=XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
        Catch ex As Exception

        End Try

        Try
            ' Any error raised by CheckRecordsAvailableOrNot is ignored, so the sheet name below
            ' is stored in every case.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' Stores the name of whichever sheet is active after CheckRecordsAvailableOrNot returns.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name


    End Sub

End Class
