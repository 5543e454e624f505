' Builds one combined sheet from the payment and receipt sheets listed in
' Ary_PaymentAndReceiptShtNames, then reduces it to the large entries. It inserts a new sheet
' after the first listed sheet and stacks every source sheet's data in column B onward, keeping
' only the first header row. It writes each source sheet's name into column A, fills that name
' down over its rows, and highlights the first cell of each block. Finally it drops one column and
' deletes rows by AutoFilter. Nearly every step works through Select, Selection and ActiveSheet,
' so the order of selections is what ties the steps together.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Excel
Imports VB = Microsoft.VisualBasic
Imports WINCER_PF.Clipboard

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Later blocks keep running when an earlier block fails, because their errors are swallowed;
    ''' only a failure in the first outer Try ends the method early. Ary_SelectedCells is cleared
    ''' and then refilled with the label cells to colour.
    ''' </summary>
    Private Sub AppendFiles_UsingMacro4PaymentGr2L()
        Dim RowsCount As Integer
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select()
        Dim ChkShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        Ary_SelectedCells.Clear()
        Try
            ' Passing the existing sheet as the second argument places the new sheet after it, and
            ' the new sheet becomes active, so the rename below applies to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ChkShtName))

            Dim ShtName As String = "CashPymtGr2Lakh"
            Dim NewShtName = GlobalVariable1.ListOfSheetNames(ShtName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = NewShtName

            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"


            ' The first sheet is stored with a trailing "$" while the others are stored as given;
            ' the loop strips "$" from every name, so both forms resolve to plain sheet names.
            Dim ListOfPartiesSheets As New ArrayList
            ListOfPartiesSheets.Add(ChkShtName & "$")
            For A = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If A = 0 Then Continue For
                ListOfPartiesSheets.Add(Ary_PaymentAndReceiptShtNames(A).ToString)
            Next

            Dim I As Integer = 0
            For ii = 0 To ListOfPartiesSheets.Count - 1
                Dim ShtName1 = ListOfPartiesSheets(ii).ToString
                ShtName1 = ShtName1.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(ShtName1).Select()
                ' A used range such as "$A$1:$G$40" gives the end cell "G40" once the "$" signs
                ' are removed. A single-cell range has no colon, so that address is used for both
                ' ends.
                Dim UsedRng As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim CellAdd() As String = UsedRng.Split(":")
                If CellAdd.Length = 1 Then CellAdd = New String() {UsedRng, UsedRng}
                CellAdd(1) = CellAdd(1).Replace("$", "")
                ' Only the first sheet contributes its header row (A1 onward); later sheets start
                ' at A2 so headers are not repeated.
                If ii = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & CellAdd(1) & "").Select()
                Else
                    ' Skips a sheet whose used range ends before row 2, meaning it has no data
                    ' below the header.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & CellAdd(1) & "").Select()
                End If


                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(NewShtName).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & I + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' For the first sheet, row 1 is the header, so the label goes in A2; for later
                ' sheets the first pasted row is already data.
                If ii = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & I + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & I + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & I + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & I + 1 & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ShtName1
                ' This row count matches the last row only because A1 is filled, so the used range
                ' starts at row 1.
                I = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    ' Returns the source sheet to A1; any error from this is ignored.
                    Globals.ThisAddIn.Application.Sheets(ShtName1).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next

            Try
                Dim row As Integer = 1
                Dim firstColumn As Integer = 1
                Dim lastColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim colHeader As String = Nothing

                Dim headcol As String = Nothing

                colHeader = "CorrLedgerName"
                headcol = System.Text.RegularExpressions.Regex.Replace(colHeader, "[^A-Za-z0-9_]", "")
                Dim LastBlankRowNo As Integer
                Dim TotalRows As Integer = I
                Dim ColHeadF03No As Integer = 3
                Dim coll As Excel.Range
                Dim NullVal As Object = Nothing

                NullVal = Globals.ThisAddIn.Application.Worksheets(NewShtName).Select()


                ' Column A from row 3 to the last row: the rows below the first label, where most
                ' cells are still empty.
                coll = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(ColHeadF03No, row), Globals.ThisAddIn.Application.Cells(I, row))
                NullVal = Nothing
                coll.Select()
                Dim Clmadd As String = Nothing
                ' After selecting coll the active cell is its top cell, A3, whose format is
                ' reapplied to the filled cells later.
                Clmadd = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim Cellval As String = Nothing
                Try

                    ' Clears cells whose value converts to an empty string, so SpecialCells below
                    ' treats them as true blanks.
                    For Each itm As Excel.Range In coll
                        Cellval = itm.Value()
                        If Cellval = "" Then
                            itm.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try

                LastBlankRowNo = 1
                coll.Select()
                Try
                    For Each itm As Excel.Range In coll
                        Cellval = itm.Value()
                        If Cellval = "" Then
                            ' An address like "$A$5" splits on "$" into "", "A" and "5", so index
                            ' 2 is the row number. If no blank is found, the value stays 1.
                            LastBlankRowNo = Split(itm.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try

                NullVal = Globals.ThisAddIn.Application.Worksheets(NewShtName).Select()


                Dim coll1 As Excel.Range
                coll1 = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(LastBlankRowNo, row), Globals.ThisAddIn.Application.Cells(TotalRows, row))
                NullVal = Nothing
                coll1.Select()
                Try
                    ' Each blank gets =R[-1]C, the cell above, so every row below a label repeats
                    ' that sheet name. SpecialCells raises an error when there are no blanks; that
                    ' error is caught and the rest of this block is skipped.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With coll1
                        ' Writing the range's values back over itself turns the formulas into
                        ' fixed text.
                        .Value = coll1.Value
                    End With

                    Globals.ThisAddIn.Application.Selection.NumberFormat = Clmadd
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try


            ' Copies only the formatting of the data cells in column B onto the label column; the
            ' header cell gets the same treatment from B1 below.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & I & "").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Try
                Dim ColorSelectedCell As String
                ' Each recorded label cell, the first row of a source block, is shaded in a tinted
                ' accent colour.
                For icol = 0 To Ary_SelectedCells.Count - 1
                    ColorSelectedCell = Ary_SelectedCells(icol).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColorSelectedCell & "").Select()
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

            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' If the merge fails, none of the later filtering or deleting runs.
            Exit Sub
        End Try

        Try
            RowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowsCount & "").Select()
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Calling AutoFilter with no arguments switches filtering on for the table starting at
            ' A1, which the filters below rely on.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try


        Try
            ' Turns off Excel prompts, including confirmation for the column and row deletes that
            ' follow.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete


            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                    :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


        Catch ex As Exception

        End Try


        Try
            Dim Chk_RowsCount As Integer
            Chk_RowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Chk_RowsCount & "").Select()
            ' Shows only rows where column G is non-blank; rows 2 onward are already selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & Chk_RowsCount & "").AutoFilter(Field:=7, Criteria1:= _
    "<>", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            ' With the filter on, deleting the selected rows removes the visible ones. Only rows
            ' with an empty column G stay.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


            Dim RowsCount1 As Integer
            RowsCount1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RowsCount1 & "").Select()
            ' This second pass removes rows whose column F is below 200000, leaving amounts of
            ' 200000 or more.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & RowsCount1 & "").AutoFilter(Field:=6, Criteria1:= _
    "<200000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Clears the filter so all remaining rows are visible again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


        Catch ex As Exception

        End Try

        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' Records the name of whichever sheet is active after CheckRecordsAvailableOrNot returns.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
    End Sub

End Class
