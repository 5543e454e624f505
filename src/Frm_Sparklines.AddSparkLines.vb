' Builds an analysis copy of the active worksheet, driven by the form's controls. The sheet is
' copied and renamed, and its rows are sorted by a chosen header column when a sort order is
' picked. Per-row statistics over the selected column range are written as formulas, used to
' delete rows at or below thresholds, and then turned into plain values. Sparklines can then go in
' a new column B, empty columns are swept out, the statistic columns are moved to start at column
' B, and a line chart or the FrmNavigate form can follow. Nearly every step acts on ActiveSheet or
' Selection, so the order of the Activate and Select calls carries state from step to step.
' ScreenUpdating and DisplayAlerts are switched off at the start and switched back on before the
' form closes, on both the normal path and the exception path.
Imports Microsoft.Office.Interop
Imports T_CAAT.ExtensionMethods
Partial Public Class Frm_Sparklines
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass. The outer Try sends any error not caught inside to the
    ''' same cleanup as the normal end, and any sheets already made stay in the workbook.
    ''' </summary>
    Protected Sub AddSparkLines()
        Try
            ' Screen updating is off so the many Select, Copy and Delete calls don't redraw the
            ' screen, alerts are off so Excel prompts don't stop the run, and frozen panes are
            ' cleared in the active window.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = False
            ' Name and used-range size of the original sheet. lastrow bounds the sort key and
            ' lastcolumn bounds the header scan on the copy. Both are counts of the used range, so
            ' they equal the last row and column only when the used range starts at A1.
            Dim fname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim lastcolumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim SparklineAddress As String = ""
            ' The range the user typed, such as "C2:N40". It names the value columns that every
            ' statistic, filter and sparkline below is built from.
            SparklineAddress = txt_selectRange.Text
            Try
                ' With combining checked, the range is shortened so that it ends TotColCnt columns
                ' earlier.
                If Chk_CombineMultipleDrCr.Checked = True Then
                    Dim Range1 As String = SparklineAddress
                    Dim Range_str1 As String = Nothing
                    Dim Range_str2 As String = Nothing
                    ' The second part of this result, split on ":", must be column letters alone,
                    ' because it is joined with "1" below to form a cell address.
                    Dim RangeAddress As String = REMOVEALPHA(Range1)
                    Dim split1() As String = RangeAddress.Split(":")
                    Range_str1 = split1(1)
                    ' The last column moves back by TotColCnt columns: "F" with TotColCnt 2 gives
                    ' "D", and "AB" gives "Z". Any error in this block is swallowed and the address
                    ' is left as typed.
                    Range_str2 = ColName(Globals.ThisAddIn.Application.ActiveSheet.Range(Range_str1 & "1").Column - TotColCnt)
                    ' Every occurrence of the old letters in the address text is replaced, so
                    ' "C2:F40" with "F" turned into "D" becomes "C2:D40".
                    SparklineAddress = SparklineAddress.Replace(Range_str1 & "", Range_str2 & "")
                End If
            Catch ex As Exception

            End Try
            ' An address that Excel can't parse throws here, which goes straight to the outer
            ' cleanup and closes the form before any sheet is copied.
            Dim rng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(SparklineAddress)
            Dim rangecount As Integer = rng.Columns.Count
            ' Column and win/loss sparklines accept at most 12 columns in the selection, so
            ' "C2:P40" (14 columns) is refused. Line-type sparklines have no limit here.
            If rb_Column.Checked = True Then
                If rangecount > 12 Then
                    ' The run stops before any sheet is copied, and EndPrb is called ahead of the
                    ' message.
                    EndPrb()
                    MessageBox.Show("Columns sparklines cannot be applied for more than 12 columns", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf rb_winLoss.Checked = True Then
                If rangecount > 12 Then
                    EndPrb()
                    MessageBox.Show("Win / Loss sparklines cannot be applied for more than 12 columns", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Dim BaseColumnIndex As Integer = 0

            Dim Inde As Integer = 0
            Dim InsertColumn As Integer = 0
            Dim Append_tableName As String = ""
            ' Copying with After places the copy next to the active sheet and makes it the active
            ' sheet. The rename and all later ActiveSheet work therefore hit the copy, and the
            ' original keeps its cells.
            Globals.ThisAddIn.Application.Sheets(fname).Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)
            ' The copy is first named by ListOfSheetNames from "Sparklines_" plus the original
            ' name. If that rename throws, a fixed name for the chosen sparkline type is tried
            ' instead, and a failure there goes to the outer cleanup.
            Append_tableName = ListOfSheetNames("Sparklines_" & fname)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = Append_tableName
            Catch ex As Exception

                If rb_Lines.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Sparklines_Lines"
                ElseIf rb_Column.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Sparklines_Column"
                ElseIf rb_winLoss.Checked = True Then
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Sparklines_WinLoss"

                End If
            End Try

            ' Steps that address the copy by name use this, while the rest rely on the copy
            ' staying the active sheet.
            Dim fname_Sparklines As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim secondColumn As String = ""
            ' Looks for the row-1 header on the copy that equals the base column picked in the
            ' combo box. A later match overwrites an earlier one, so with duplicate headers the
            ' rightmost wins. With no match, secondColumn stays empty.
            For i As Integer = 1 To lastcolumn
                If cb_BaseColumn.SelectedItem = Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Cells(1, i).Value Then
                    BaseColumnIndex = i
                    ' The address comes back as "$C$1", and splitting on "$" gives "", "C" and
                    ' "1", so item 1 is the column letter.
                    secondColumn = Split(Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Cells(1, i).Address, "$")(1)
                End If
            Next

            ' Activation makes the copy the sheet that ActiveSheet and the unqualified
            ' Application.Range calls below resolve against.
            Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Activate()
            Dim rangetableAddress As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            Dim Adress As String = rangetableAddress.Address.ToString
            ' With "$" removed, "$A$1:$H$50" becomes "A1:H50", the whole used block handed to
            ' Sort.SetRange.
            Adress = Adress.Replace("$", "")


            Try

                ' Rows are reordered only when ascending or descending is chosen; otherwise they
                ' keep their original order.
                If rb_PriAscending.Checked = True Then
                    ' Clearing first keeps sort keys already stored on this sheet from joining the
                    ' new sort, so the chosen column is the only key.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fname_Sparklines).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Columns(secondColumn & ":" & secondColumn).Select()

                    ' The key covers rows 2 to lastrow of the chosen column, and Header xlYes
                    ' keeps row 1 in place as headings, so only data rows move.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fname_Sparklines).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Range(secondColumn & "2" & ":" & secondColumn & lastrow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Sort
                        ' Application.Range resolves on the active sheet, which must still be the
                        ' copy for the sort to cover the intended cells.
                        .SetRange(Globals.ThisAddIn.Application.Range(Adress))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With

                ElseIf rb_PriDescending.Checked = True Then

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fname_Sparklines).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fname_Sparklines).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Columns(secondColumn & ":" & secondColumn).Select()
                    ' Same sort as the ascending branch, with the order reversed.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(fname_Sparklines).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Range(secondColumn & "2" & ":" & secondColumn & lastrow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range(Adress))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                End If
                ' Selecting A1 replaces the whole-column selection left by the sort setup. Any
                ' sort error is swallowed and the rows keep their order.
                Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Cells(1, 1).Select()
            Catch ex As Exception

            End Try

            ' Splits the final address into its two ends. For "C2:N40", LastRowC1 is "C2" (row 2,
            ' letters "C") and LastRowC2 is "N40" (row 40, letters "N"). The regex keeps letters
            ' only, so "AB12" gives "AB".
            Dim LastRowC1 As String = Split(SparklineAddress, ":")(0)

            Dim LastRowC1Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(LastRowC1).Row
            Dim rowChracters As String = System.Text.RegularExpressions.Regex.Replace(LastRowC1, "[^a-zA-Z]", "")
            Dim LastRowC2 As String = Split(SparklineAddress, ":")(1)

            ' lastRowC2Row is the last data row. Every filter below lowers it by one for each
            ' deleted row, so later FillDown and sparkline ranges end at the row that now holds
            ' the last kept data.
            Dim lastRowC2Row As Integer = Globals.ThisAddIn.Application.ActiveSheet.Range(LastRowC2).Row
            Dim secondrowChracters As String = System.Text.RegularExpressions.Regex.Replace(LastRowC2, "[^a-zA-Z]", "")

            ' Column count of the copy after sorting. Statistic columns are written just past it,
            ' at lastColumncnt + 1 and beyond.
            Dim lastColumncnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' The selected columns in row 2, where the formula is written, with "$" removed, so
            ' the address is relative. FillDown then shifts it per row, so "C2:N2" in row 2
            ' becomes "C3:N3" in row 3.
            Dim SparklineFormulaAddress As String = Globals.ThisAddIn.Application.Range(rowChracters & 2 & ":" & secondrowChracters & 2).Address.ToString
            SparklineFormulaAddress = SparklineFormulaAddress.Replace("$", "")

            Try
                ' Variance is a temporary column: it is filled, used to filter rows, and then
                ' deleted. Its formula gives the spread as a percent of the minimum, so values
                ' from 50 to 100 give (100-50)*100/50 = 100.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lastColumncnt + 1).Value = "Variance"
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumncnt + 1).Value = "=(MAX(" & SparklineFormulaAddress & ")-MIN(" & SparklineFormulaAddress & ")) *100/MIN(" & SparklineFormulaAddress & ")"
                ' FillDown copies the row-2 formula down to lastRowC2Row, and each row's copy
                ' points at its own row of the selection.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumncnt + 1), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, lastColumncnt + 1)).FillDown()
                ' Rows are walked from the bottom up so that deleting row i never shifts a row not
                ' yet checked. Walking top down would skip the row that moves up into i.
                For i As Integer = lastRowC2Row To 2 Step -1
                    Dim Check As Integer = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, lastColumncnt + 1).Value
                    ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4. A row is
                    ' deleted when the rounded value is at or below the threshold. With the filter
                    ' checked, a threshold that is not a number throws, and this Try then skips
                    ' the rest of the step.
                    If Chk_Variances.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, lastColumncnt + 1).Value) <= CInt(txt_Resultcondition.Text) Then
                        If Chk_Variances.Checked = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete()
                            lastRowC2Row = lastRowC2Row - 1
                        End If
                    End If
                Next
                ' The column is removed whether or not the filter ran, so Variance never reaches
                ' the output. An error earlier in this Try skips the delete.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(lastColumncnt + 1).EntireColumn.Delete()

            Catch ex As Exception

            End Try

            ' InsertColumn holds the column of the last statistic kept so far, and each checked
            ' statistic below takes the next one. After the Variance delete, column lastColumncnt
            ' + 1 is empty and Count is written at lastColumncnt + 2. The sweep for empty columns
            ' near the end removes that gap.
            InsertColumn = lastColumncnt + 1
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lastColumncnt + 2).Value = "Count"
                ' COUNT counts numeric cells only, so a row whose 12 selected cells include 3
                ' blanks or text values gets 9.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumncnt + 2).Value = "=Count(" & SparklineFormulaAddress & ")"
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lastColumncnt + 2), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, lastColumncnt + 2)).FillDown()
                For i As Integer = lastRowC2Row To 2 Step -1
                    ' With the occurrence filter on, rows whose rounded count is at or below the
                    ' trend threshold are deleted, bottom up as before. With threshold 5, rows
                    ' holding 5 or fewer numbers are dropped.
                    If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, lastColumncnt + 2).Value) <= CInt(txt_TrendCondtion.Text) Then
                        If Chk_Count_Occurrence.Checked = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete()
                            lastRowC2Row = lastRowC2Row - 1
                        End If
                    End If
                Next
                ' When Count is unchecked, its column is deleted after it has filtered the rows,
                ' so the count can filter without appearing in the output.
                If Chk_Count.Checked = False Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lastColumncnt + 2).EntireColumn.Delete()

                Else
                    ' When Count is kept, it becomes the last statistic, so InsertColumn moves to
                    ' lastColumncnt + 2.
                    InsertColumn = InsertColumn + 1
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        ' Copying the column and pasting values onto the same cells turns each
                        ' formula into its result, and format "0" shows whole numbers. If this
                        ' fails, the error is swallowed and the formulas stay.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try

            ' Each optional statistic follows the same pattern: a header, a row-2 formula,
            ' FillDown, the occurrence-threshold filter applied to this column's own values, and
            ' conversion to values. With Count kept, Sum lands at lastColumncnt + 3; with Count
            ' deleted, it lands at lastColumncnt + 2.
            If Chk_Sum.Checked = True Then
                Try
                    InsertColumn = InsertColumn + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, InsertColumn).Value = "Sum"
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn).Value = "=Sum(" & SparklineFormulaAddress & ")"
                    Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, InsertColumn)).FillDown()
                    For n = lastRowC2Row To 2 Step -1

                        ' This filter compares the rounded sum, not the count, with the trend
                        ' threshold. With threshold 10, a row summing to 9.6 rounds to 10 and is
                        ' deleted, while 10.6 rounds to 11 and stays.
                        If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(n, InsertColumn).Value) <= CInt(txt_TrendCondtion.Text) Then
                            If Chk_Count_Occurrence.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(n).EntireRow.Delete()
                                lastRowC2Row = lastRowC2Row - 1
                            End If
                        End If
                    Next
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            End If
            ' Average of the numeric cells in the row's selection. When the filter is on, rows
            ' whose rounded average is at or below the trend threshold are dropped.
            If Chk_Average.Checked = True Then
                Try
                    InsertColumn = InsertColumn + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, InsertColumn).Value = "Average"
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn).Value = "=Average(" & SparklineFormulaAddress & ")"
                    Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, InsertColumn)).FillDown()
                    For n As Integer = lastRowC2Row To 2 Step -1

                        If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(n, InsertColumn).Value) <= CInt(txt_TrendCondtion.Text) Then
                            If Chk_Count_Occurrence.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(n).EntireRow.Delete()
                                lastRowC2Row = lastRowC2Row - 1
                            End If
                        End If
                    Next
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            End If
            ' Minimum of the row's selection, filtered the same way on its own rounded value.
            If Chk_Minimum.Checked = True Then
                Try
                    InsertColumn = InsertColumn + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, InsertColumn).Value = "Minimum"
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn).Value = "=Min(" & SparklineFormulaAddress & ")"
                    Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, InsertColumn)).FillDown()
                    For n As Integer = lastRowC2Row To 2 Step -1

                        If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(n, InsertColumn).Value) <= CInt(txt_TrendCondtion.Text) Then
                            If Chk_Count_Occurrence.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(n).EntireRow.Delete()
                                lastRowC2Row = lastRowC2Row - 1
                            End If
                        End If
                    Next
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            End If
            ' Maximum of the row's selection, filtered the same way on its own rounded value.
            If Chk_Maximum.Checked = True Then
                Try
                    InsertColumn = InsertColumn + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, InsertColumn).Value = "Maximum"
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn).Value = "=Max(" & SparklineFormulaAddress & ")"
                    Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, InsertColumn)).FillDown()
                    For n As Integer = lastRowC2Row To 2 Step -1

                        If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(n, InsertColumn).Value) <= CInt(txt_TrendCondtion.Text) Then
                            If Chk_Count_Occurrence.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(n).EntireRow.Delete()
                                lastRowC2Row = lastRowC2Row - 1
                            End If
                        End If
                    Next
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            End If

            If Chk_MVF.Checked = True Then
                Try
                    InsertColumn = InsertColumn + 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, InsertColumn).Value = "MVF"
                    ' MVF is the spread divided by the minimum, without the factor of 100, so
                    ' values from 100 to 150 give (150-100)/100 = 0.5. Under the filter, CInt
                    ' rounds 0.5 to 0, so with threshold 0 that row is deleted.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn).Value = "=(Max(" & SparklineFormulaAddress & ")-Min(" & SparklineFormulaAddress & "))/Min(" & SparklineFormulaAddress & ")"
                    Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, InsertColumn), Globals.ThisAddIn.Application.ActiveSheet.Cells(lastRowC2Row, InsertColumn)).FillDown()
                    For n = lastRowC2Row To 2 Step -1

                        If Chk_Count_Occurrence.Checked = True AndAlso CInt(Globals.ThisAddIn.Application.ActiveSheet.Cells(n, InsertColumn).Value) <= CInt(txt_TrendCondtion.Text) Then
                            If Chk_Count_Occurrence.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(n).EntireRow.Delete()
                                lastRowC2Row = lastRowC2Row - 1
                            End If
                        End If
                    Next
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(InsertColumn).Select()
                        ' A minimum of zero makes the formula give #DIV/0!. After the values are
                        ' pasted, the Replace turns cells matching that text into 0, and format
                        ' "0.00" keeps two decimals.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="0", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00"
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
            End If
            If rb_SparkLine.Checked = True Then
                Dim LastallcolumnCOunt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim LastAllColumn As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try

                    LastAllColumn = Split(LastAllColumn, ":")(1)
                    LastAllColumn = LastAllColumn.Replace("$", "")
                    ' The new column B pushes all data one column to the right, including the
                    ' statistic columns, so the source is the selection one column further right.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").Insert(Shift:=Excel.XlInsertShiftDirection.xlShiftToRight)
                    ' The source is the selection as it stands after filtering. With "C2:N38", the
                    ' source becomes "D2:O38", one source row for each sparkline cell in B2:B38.
                    Dim SourceRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(rowChracters & LastRowC1Row & ":" & secondrowChracters & lastRowC2Row).Offset(0, 1)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Value = "Sparklines"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C" & LastRowC1Row & ":" & LastRowC2).Select()
                    ' The B cells must be the selection, because the formatting below reads
                    ' Selection.SparklineGroups.Item(1) to reach the group added here.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LastRowC1Row & ":B" & lastRowC2Row).Select()
                    If rb_Lines.Checked = True Then
                        ' SourceData takes the address as text. Address with no arguments is
                        ' absolute and carries no sheet name, so it is read on the active sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$B$" & LastRowC1Row & ":" & "$B$" & lastRowC2Row).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:=SourceRange.Address)
                    ElseIf rb_Column.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$B$" & LastRowC1Row & ":" & "$B$" & lastRowC2Row).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:=SourceRange.Address)
                    ElseIf rb_winLoss.Checked = True Then
                        ' Win/loss sparklines use the xlSparkColumnStacked100 member of
                        ' XlSparkType.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$B$" & LastRowC1Row & ":" & "$B$" & lastRowC2Row).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:=SourceRange.Address)
                    End If
                    ' Colours are set by theme colour and tint on the first sparkline group of the
                    ' selection. An error here, like one while adding the group, is swallowed, and
                    ' the sheet keeps whatever was already made.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.ThemeColor = 6
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.TintAndShade = 0.399975585192419
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.TintAndShade = 0.399975585192419
                Catch ex As Exception

                End Try
            End If

            ' Deletes each column of the used range that has no non-empty cell, such as the gap
            ' left by Variance. Walking right to left keeps the indexes of the columns still to be
            ' checked valid.
            Dim lstcolcount1 As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For n As Long = lstcolcount1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(n)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(n).EntireColumn.Delete()
                End If
            Next

            Dim lstcolcount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            Dim aList As New List(Of Integer)

            For n As Long = lstcolcount To 2 Step -1
                Dim rowNum As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value
                If rowNum = "MVF" OrElse rowNum = "Maximum" OrElse rowNum = "Minimum" OrElse rowNum = "Count" OrElse rowNum = "Average" OrElse rowNum = "Sum" Then

                    aList.Add(n)
                End If

            Next
            Try
                ' The two end columns span the whole statistic block, which is cut and inserted at
                ' column B while the other columns shift right, so H:J moves to B:D and a
                ' Sparklines column moves past the block. With no statistic column, aList(0)
                ' throws and nothing moves.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.ActiveSheet.cells(1, aList(0)).EntireColumn, Globals.ThisAddIn.Application.ActiveSheet.cells(1, aList(aList.Count - 1)).EntireColumn).Select()

                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns(2).Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlInsertShiftDirection.xlShiftToRight)
            Catch ex As Exception

            End Try
            ' The whole sheet is selected and every border kind, diagonals and inside lines
            ' included, is set to none. All columns of the report sheet are then fitted to their
            ' contents.
            Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Columns().AutoFit()

            Globals.ThisAddIn.Application.Worksheets(fname_Sparklines).Cells(1, 1).Select()
            ' Chart options: the display form, or a line chart placed either on this sheet or on a
            ' fresh copy of it.
            If rb_Chart.Checked = True Then
                If Rb_DisplayForm.Checked = True Then
                    Dim s As FrmNavigate = New FrmNavigate
                    STartProgressBar()
                    With s
                        ' The form's data comes from GlobalVariable1.cDs, which this method reads
                        ' but does not fill. With no rows, the progress bar is ended and the form
                        ' closes.
                        If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                            EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                            Exit Sub
                        End If
                        .DataGridView1.DoubleBuffered(True)
                        Try

                            ' A table of 255 or more columns is offered as a chart on a sheet
                            ' instead of the form, and answering No closes the form without
                            ' showing anything.
                            If GlobalVariable1.cDs.Tables(0).Columns.Count >= 255 Then
                                If MessageBox.Show("Results cannot be displayed in the Display Form.Do you want to display the chart in Excel?", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                    GlobalVariable1.DatatableToExcel(GlobalVariable1.cDs.Tables(0))
                                    ' The chart is built from the used range of whichever sheet is
                                    ' active after DatatableToExcel, and ChartObjects(1) is taken
                                    ' as the chart to place.
                                    Dim displaySheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                                    Dim rngaddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                                    Globals.ThisAddIn.Application.ActiveSheet.Range(rngaddress).Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                                    Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                                    Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Source:=Globals.ThisAddIn.Application.Range(rngaddress), PlotBy:=System.Type.Missing)
                                    Globals.ThisAddIn.Application.ActiveChart.ApplyLayout((1))

                                    Dim LstRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                                    Dim Rgn As Excel.Range
                                    ' The chart is sized to columns A to G, starting two rows
                                    ' below the data and running 14 rows; with 40 used rows that
                                    ' is A42:G55.
                                    Rgn = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LstRow + 2 & ":" & "G" & LstRow + 15)
                                    Dim objChartObj As Excel.ChartObject
                                    objChartObj = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                                    With objChartObj
                                        .Top = Rgn(1).Top
                                        .Left = Rgn(1).Left
                                        .Width = Rgn.Width
                                        .Height = Rgn.Height
                                    End With
                                    EndProgressBar()
                                Else
                                    Me.Close()
                                    Exit Sub
                                End If
                            Else
                                ' ShowDialog blocks until the form is closed, and only then does
                                ' the progress bar end.
                                .ShowDialog()
                                EndProgressBar()
                            End If
                        Catch ex As Exception

                        End Try
                    End With

                Else
                    ' With a new sheet chosen, the report sheet is copied again and the chart goes
                    ' on that copy; otherwise the chart goes on the report sheet itself.
                    If rb_newsheet.Checked = True Then
                        Dim newsheetName As String = ""
                        Globals.ThisAddIn.Application.Sheets(fname_Sparklines).Copy(After:=Globals.ThisAddIn.Application.Sheets(fname_Sparklines))
                        Try
                            newsheetName = fname_Sparklines & "_" & "Chart"
                            Globals.ThisAddIn.Application.ActiveSheet.Name = newsheetName
                        Catch ex As Exception
                            ' If the name is taken, the current second (0 to 59) is appended, as
                            ' in "_Chart37", and a clash with that name too goes to the outer
                            ' cleanup.
                            newsheetName = fname_Sparklines & "_" & "Chart" & Now.Second
                            Globals.ThisAddIn.Application.ActiveSheet.Name = newsheetName
                        End Try
                        Globals.ThisAddIn.Application.Worksheets(newsheetName).Activate()
                    End If
                    ' The line chart plots the sheet's whole used range, headings included.
                    Dim rngaddress1 As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Globals.ThisAddIn.Application.ActiveSheet.Range(rngaddress1).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                    Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                    Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Source:=Globals.ThisAddIn.Application.Range(rngaddress1), PlotBy:=System.Type.Missing)
                    Globals.ThisAddIn.Application.ActiveChart.ApplyLayout((1))
                    If rb_RightofData.Checked = True Then
                        Dim LstColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Dim FirstCol As String = ""
                        Dim SecondCol As String = ""

                        ' Only the column letters are taken from these addresses, and they are the
                        ' same on any sheet. With 8 used columns, FirstCol is "I" and SecondCol is
                        ' "O", and the chart fills I1:O13.
                        FirstCol = Split(Globals.ThisAddIn.Application.Worksheets(fname).Cells(1, LstColumn + 1).Address, "$")(1)
                        SecondCol = Split(Globals.ThisAddIn.Application.Worksheets(fname).Cells(1, LstColumn + 7).Address, "$")(1)

                        Dim Rgn As Excel.Range
                        Rgn = Globals.ThisAddIn.Application.ActiveSheet.Range(FirstCol & "1" & ":" & SecondCol & "13")
                        Dim objChartObj As Excel.ChartObject
                        ' ActiveChart.Parent is the ChartObject that holds the chart, and its Top,
                        ' Left, Width and Height place and size it.
                        objChartObj = Globals.ThisAddIn.Application.ActiveChart.Parent
                        With objChartObj
                            .Top = Rgn(1).Top
                            .Left = Rgn(1).Left
                            .Width = Rgn.Width
                            .Height = Rgn.Height
                        End With
                    ElseIf rb_BelowData.Checked = True Then
                        ' Placed as in the display-form path: one blank row below the data, 14
                        ' rows tall, across columns A to G.
                        Dim LstRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Dim Rgn As Excel.Range
                        Rgn = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LstRow + 2 & ":" & "G" & LstRow + 15)
                        Dim objChartObj As Excel.ChartObject
                        objChartObj = Globals.ThisAddIn.Application.ActiveChart.Parent
                        With objChartObj
                            .Top = Rgn(1).Top
                            .Left = Rgn(1).Left
                            .Width = Rgn.Width
                            .Height = Rgn.Height
                        End With
                    End If
                End If

            End If
            Globals.ThisAddIn.Application.Range("A1").Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns B to G, where the statistic block begins after the move, get the Comma
                ' style, except a column headed "Count", which keeps its whole-number format. Any
                ' other columns that fall within B to G are styled as well.
                For i As Long = 2 To 7
                    Dim flag As String = Nothing
                    flag = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                    If flag = "Count" Then

                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.Range("A1").Select()
                    End If
                Next
            Catch ex As Exception

            End Try
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            ' Any error not caught by an inner Try lands here and gets the same restore-and-close
            ' steps as the normal end.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        End Try
    End Sub
End Class
