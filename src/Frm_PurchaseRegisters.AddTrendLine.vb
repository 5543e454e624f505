' Builds a trend sheet from the active worksheet. It finds a key column and a value column by
' their row-1 headers, splits the data rows into runs of consecutive rows that share a key, and
' writes each run's values as one transposed row on a newly added sheet. Settings held in
' GlobalVariable1 choose the grouping layout (DB_Trendline21), an optional percentage-spread
' filter (DB_Trendline12, DB_Trendline13), and whether the output gets sparklines or a line chart
' (DB_Trendline15, DB_Trendline16, TrendChartNewsheet, TrendChartPositionBelow). Data moves
' between sheets through Copy, Select and PasteSpecial, so the order of the Activate and Select
' calls matters. Each exit path calls GlobalVariable1.EndPrb, restores screen updating and alerts,
' and closes the form.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Reflection
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits Form

    ''' <summary>
    ''' Runs the whole trend build in one pass over the source sheet and then formats the result.
    ''' Any exception that is not swallowed by an inner Try lands in the outer Catch. That Catch
    ''' restores Excel settings and closes the form, and the sheet already added and partly filled
    ''' stays in the workbook.
    ''' </summary>
    Protected Sub AddTrendLine()
        Try
            ' Both flags are switched back on along all three exits: the no-records return, the
            ' normal end and the outer Catch. Any new early return has to restore them too.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ColName As String = ""
            ' The first element of DB_Trendline9 is an optional outer grouping header. If reading
            ' it fails, ColName stays empty, and Details mode then falls back to single-key
            ' grouping.
            Try
                ColName = GlobalVariable1.DB_Trendline9(0).ToString
            Catch ex As Exception

            End Try
            Dim ActSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The loops below use these counts as absolute row and column numbers. That makes
            ' sense only when the used range starts at A1: headers in row 1, data from row 2 to
            ' TotalRows.
            Dim TotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim TotalColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' ColumnDetails is the key column, ColumnDetails_U2 the value column and ColumnSummary
            ' the optional outer key column. Each stays 0 when its header is not found, and a
            ' later Cells(row, 0) call then throws into the outer Catch.
            Dim ColumnDetails As Integer = 0
            Dim ColumnDetails_U2 As Integer = 0
            Dim ColumnSummary As Integer = 0
            Dim ColumnSummary_U As Integer = 0

            ' The new sheet is inserted after the source sheet and becomes the active sheet, which
            ' is why the rename below goes through ActiveSheet.
            Globals.ThisAddIn.Application.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveSheet, Missing.Value, Missing.Value)
            Dim SummarySheet As String = ""

            SummarySheet = GlobalVariable1.ListOfSheetNames("TL_" & ActSheet)
            ' If the rename fails (for example, the name is already taken), the sheet keeps the
            ' default name Excel gave it. ActSheet_2 is read back afterwards so later code always
            ' uses the name that actually stuck.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SummarySheet
            Catch ex As Exception

            End Try

            Dim ActSheet_2 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim SummaryColumn As String = ""
            Dim SummaryColumn_U2 As String = ""
            Dim SummaryColumn_U As String = ""
            Dim SummaryColumn_U3 As String = ""
            ' RowNo walks the header columns, not rows. When a header appears twice, the last
            ' matching column wins. Address returns something like "$D$1"; splitting on "$" gives
            ' "", "D", "1", so index 1 is the column letter "D".
            For RowNo = 1 To TotalColumns
                If GlobalVariable1.DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Value Then
                    ColumnDetails = RowNo
                    SummaryColumn = Split(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Address, "$")(1)
                End If
                If GlobalVariable1.DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Value Then
                    ColumnDetails_U2 = RowNo
                    SummaryColumn_U2 = Split(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Address, "$")(1)
                End If
                If ColName <> "" Then
                    If ColName = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Value Then
                        ColumnSummary = RowNo
                        SummaryColumn_U = Split(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, RowNo).Address, "$")(1)
                    End If
                End If
                Try
                Catch ex As Exception

                End Try

            Next
            ' Reactivates the source sheet, because the Select calls below work only on the active
            ' sheet.
            Globals.ThisAddIn.Application.Worksheets(ActSheet).Activate()
            Dim SelRangeDetails As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            ' Copies the value column and pastes it onto itself as values, so formulas become
            ' their results. The ranges later copied to the trend sheet then carry fixed numbers
            ' rather than formulas that would re-point at another sheet. An empty SummaryColumn_U2
            ' makes the range invalid, and the error is swallowed.
            Try
                Globals.ThisAddIn.Application.Worksheets(ActSheet).Columns(SummaryColumn_U2 & ":" & SummaryColumn_U2).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(ActSheet).Columns(SummaryColumn_U2 & ":" & SummaryColumn_U2).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception

            End Try
            Dim FetchRange_Column22 As String = ""
            FetchRange_Column22 = SelRangeDetails.Address(Type.Missing, Type.Missing, Excel.XlReferenceStyle.xlA1, Type.Missing, Type.Missing).ToString
            FetchRange_Column22 = FetchRange_Column22.Replace("$", "")

            Dim CompID As String = ""
            ' _Re1 collects the row numbers of the current run and _Re2 its values. Runs are
            ' contiguous, so only the first and last row numbers are needed to rebuild the source
            ' range.
            Dim _Re1 As New List(Of Integer)
            Dim _Re2 As New List(Of Double)
            Dim _Count As Integer = 0
            Dim _Per As Double = 0
            ' Summary mode groups on the single key column and writes the key to column A of the
            ' trend sheet.
            If GlobalVariable1.DB_Trendline21 = "Summary" Then
                For RowNo = 2 To TotalRows
                    _Per = 0
                    CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails).Value
                    ' If the next row has the same key, this row extends the current run.
                    ' Otherwise the run ends here. Row TotalRows + 1 lies past the used range and
                    ' is empty, so it differs from any non-empty key and the last run closes on
                    ' the final data row.
                    If CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                        _Re1.Add(RowNo)
                        _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                    Else
                        If CompID <> Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                            _Re1.Add(RowNo)
                            _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)

                            ' Percentage spread of the run, measured against its smallest value.
                            ' For example, values 100, 150 and 120 give (150 - 100) * 100 / 100 =
                            ' 50. A minimum of 0 divides a Double by zero and yields Infinity, or
                            ' NaN when every value is 0, instead of throwing.
                            _Per = ((_Re2.Max - _Re2.Min) * 100) / _Re2.Min

                            ' In "Variance" mode a run is written only if its spread exceeds
                            ' DB_Trendline13. With a threshold of 40, the 50% run above is kept;
                            ' with 60 it is dropped. A threshold of 0 keeps every run, including
                            ' NaN spreads, because Or evaluates the equality test whatever the
                            ' comparison gives.
                            If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                If _Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                    ' Copies the run's value cells, rows _Re1(0) through the last
                                    ' entry of _Re1, as one vertical block.
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                    ' The trend sheet must be active for the Range.Select below to
                                    ' succeed.
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                    ' _Count is the next output row on the trend sheet, so written
                                    ' runs are packed from row 1 with no header row.
                                    _Count = _Count + 1
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                    ' For sparklines the values start in column C, leaving column
                                    ' B free for the sparkline cell. For a chart they start in
                                    ' column B. If DB_Trendline15 matches neither, nothing is
                                    ' selected here and the paste lands wherever the selection
                                    ' already is.
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("B" & _Count).Select()
                                    End If
                                    ' Transpose turns the vertical run into a horizontal row. A
                                    ' run of 3 values pasted at C5 fills C5:E5. xlPasteAll also
                                    ' brings the source formatting along.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    ' Clears the copy marquee so the next Copy starts cleanly.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                            Else
                                ' Outside "Variance" mode every run is written, whatever its
                                ' spread.
                                Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                _Count = _Count + 1
                                Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("B" & _Count).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Resets the run buffers. Without this, values from earlier runs would
                            ' leak into the next run's Max and Min and into its copy range.
                            _Re2.Clear()
                            _Re1.Clear()
                            ' Returns to the source sheet before scanning continues.
                            Globals.ThisAddIn.Application.Worksheets(ActSheet).Activate()
                        End If
                    End If
                Next
            ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then
                ' In Details mode with an outer key, a run breaks when either key changes. Rows
                ' keyed (X,a), (X,a), (X,b), (Y,b) produce three runs: rows 2–3, row 4 and row 5.
                ' CompID holds the outer key and CompID2 the inner one.
                Dim CompID2 As String = ""
                For RowNo = 2 To TotalRows
                    If ColName <> "" Then
                        CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnSummary).Value
                        CompID2 = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails).Value
                        ' The outer key continues on the next row, so only an inner-key change
                        ' ends the run.
                        If CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnSummary).Value Then
                            If CompID2 = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                                _Re1.Add(RowNo)
                                _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                            Else
                                If CompID2 <> Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                                    _Re1.Add(RowNo)
                                    _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                                    _Per = ((_Re2.Max - _Re2.Min) * 100) / _Re2.Min

                                    If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                        If _Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                            _Count = _Count + 1
                                            ' Both keys are written, to columns A and B. The
                                            ' values therefore start one column further right than
                                            ' in Summary mode: D for sparklines (leaving C for the
                                            ' sparkline) or C for a chart.
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 2).Value = CompID2
                                            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("D" & _Count).Select()
                                            ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If
                                    Else
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                        _Count = _Count + 1
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 2).Value = CompID2

                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("D" & _Count).Select()
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    _Re2.Clear()
                                    _Re1.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet).Activate()
                                End If
                            End If
                        Else
                            ' The outer key changes on the next row, so the run ends whatever the
                            ' inner key does. The CompID2 written is the current row's inner key.
                            If CompID <> Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnSummary).Value Then
                                _Re1.Add(RowNo)
                                _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                                _Per = ((_Re2.Max - _Re2.Min) * 100) / _Re2.Min

                                If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                    If _Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                        _Count = _Count + 1
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 2).Value = CompID2
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("D" & _Count).Select()
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                    _Count = _Count + 1
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 2).Value = CompID2

                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("D" & _Count).Select()
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                _Re2.Clear()
                                _Re1.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActSheet).Activate()
                            End If
                        End If
                    Else
                        ' Without an outer key, Details mode groups and lays out exactly like
                        ' Summary mode: key in A, values from C or B.
                        CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails).Value
                        If CompID = Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                            _Re1.Add(RowNo)
                            _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                        Else
                            If CompID <> Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo + 1, ColumnDetails).Value Then
                                _Re1.Add(RowNo)
                                _Re2.Add(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(RowNo, ColumnDetails_U2).Value)
                                _Per = ((_Re2.Max - _Re2.Min) * 100) / _Re2.Min

                                If GlobalVariable1.DB_Trendline12 = "Variance" Then
                                    If _Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                        _Count = _Count + 1
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("B" & _Count).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(0), ColumnDetails_U2), Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(_Re1(_Re1.Count - 1), ColumnDetails_U2)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
                                    _Count = _Count + 1
                                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(_Count, 1).Value = CompID
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("C" & _Count).Select()
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Range("B" & _Count).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                _Re2.Clear()
                                _Re1.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActSheet).Activate()
                            End If
                        End If
                    End If


                Next
            End If
            ' From here on, ActiveSheet refers to the trend sheet.
            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Activate()
            Try
                ' An empty sheet with no shapes means no group was written, which includes an
                ' unrecognised DB_Trendline21. This path also calls EndPrb and closes the form
                ' before returning.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(1, 1).Value = "No Records available"
                    GlobalVariable1.EndPrb()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            ' Sparkline mode adds one sparkline per written row, placed in the column left empty
            ' during the paste.
            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                Dim TotalRows2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' The used-range address looks like "$A$1:$F$12". Splitting on ":" and removing
                ' "$" leaves "F12", the bottom-right corner used to build the source range. A
                ' single-cell used range has no ":", so indexing the split throws and the inner
                ' Catch skips sparklines.
                Dim UsedRangeSheet As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try
                    UsedRangeSheet = Split(UsedRangeSheet, ":")(1)
                    UsedRangeSheet = UsedRangeSheet.Replace("$", "")
                    ' Summary layout: with a used range ending at F12, sparklines go in B1:B12 and
                    ' read from C1:F12, so each row's values drive the sparkline in that row.
                    If GlobalVariable1.DB_Trendline21 = "Summary" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & UsedRangeSheet).Select()
                        ' The second Select leaves the sparkline location range selected, which is
                        ' what lets Selection.SparklineGroups.Item(1) further down refer to the
                        ' group just added. The first Select has no lasting effect on which group
                        ' is styled.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TotalRows2).Select()
                        If GlobalVariable1.DB_Trendline16 = "Lines" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & UsedRangeSheet)
                        ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & UsedRangeSheet)
                        ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                            ' "WinLoss" maps to Excel's win/loss sparkline type,
                            ' xlSparkColumnStacked100.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & UsedRangeSheet)
                        End If
                    ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then
                        ' Details layout with both keys: the location column shifts to C and the
                        ' source to D onward, matching where the values were pasted.
                        If ColName <> "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & UsedRangeSheet).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & TotalRows2).Select()
                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="D1:" & UsedRangeSheet)
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="D1:" & UsedRangeSheet)
                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & UsedRangeSheet)
                            End If
                        Else
                            ' Details without an outer key uses the same B and C columns as
                            ' Summary, matching the layout written at 224.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & UsedRangeSheet).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TotalRows2).Select()
                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & UsedRangeSheet)
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & UsedRangeSheet)
                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRows2).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & UsedRangeSheet)
                            End If
                        End If
                    End If

                    ' Applies fixed theme colour indexes and tints to the series and to the
                    ' marker, negative, high, low, first and last points of the group. If any of
                    ' these calls fails, the inner Catch stops the remaining styling but keeps the
                    ' sparklines.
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

            ' xlPasteAll copied the source cells' borders along with the values. These lines
            ' remove every border on the trend sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone

            ' Autofit runs after the paste and border changes so that column widths fit the final
            ' contents.
            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(ActSheet_2).Cells(1, 1).Select()
            ' Chart mode plots the whole used range of the trend sheet, key columns included, as
            ' one line chart.
            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                Dim _SelRange As String
                If GlobalVariable1.TrendChartNewsheet = True Then
                    Dim NewSheetNm As String = ""
                    ' When a separate chart sheet is wanted, the trend sheet is copied after
                    ' itself. The copy becomes active, so the chart code below works on the copy
                    ' and leaves the trend sheet without a chart.
                    Globals.ThisAddIn.Application.Sheets(ActSheet_2).Copy(After:=Globals.ThisAddIn.Application.Sheets(ActSheet_2))
                    Try
                        NewSheetNm = ActSheet_2 & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetNm
                    Catch ex As Exception
                        ' If the "_Chart" name is taken, the current second (0–59) is appended. A
                        ' name clash there too throws into the outer Catch.
                        NewSheetNm = ActSheet_2 & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetNm
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(NewSheetNm).Activate()
                End If

                ' The used-range address is read from whichever sheet is active now, the copy or
                ' the trend sheet. Application.Range at 377 resolves it against that same active
                ' sheet.
                _SelRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(_SelRange).Select()
                ' AddChart picks up the current selection. SetSourceData then sets the source
                ' range explicitly so the chart does not depend on what Excel guesses from that
                ' selection.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart().Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                CType(Globals.ThisAddIn.Application.ActiveChart, Excel._Chart).SetSourceData(Globals.ThisAddIn.Application.Range(_SelRange))
                CType(Globals.ThisAddIn.Application.ActiveChart, Excel._Chart).ApplyLayout(1)

                ' Places the chart to the right of the data over 7 columns and 13 rows. With 5
                ' used columns that is F1:L13. The column letters are taken from the source
                ' sheet's cells, but letters are the same on every sheet.
                If GlobalVariable1.TrendChartPositionBelow = False Then
                    Dim SelcolumnNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim SColumnNo As String = ""
                    Dim EColumnNo As String = ""
                    SColumnNo = Split(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, SelcolumnNo + 1).Address, "$")(1)
                    EColumnNo = Split(Globals.ThisAddIn.Application.Worksheets(ActSheet).Cells(1, SelcolumnNo + 7).Address, "$")(1)
                    Dim SelRangeDetails2 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(SColumnNo & "1:" & EColumnNo & "13")
                    ' ChartObjects(1) is the chart just added, since neither the new trend sheet
                    ' nor its copy held a chart before.
                    Dim Chrt As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                    With Chrt
                        .Top = SelRangeDetails2(1).Top
                        .Left = SelRangeDetails2(1).Left
                        .Width = SelRangeDetails2.Width
                        .Height = SelRangeDetails2.Height
                    End With
                ElseIf GlobalVariable1.TrendChartPositionBelow = True Then
                    ' Places the chart below the data, one empty row down, over A:G. With 10 used
                    ' rows that is A12:G25.
                    Dim SelrowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim SelRangeDetails2 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & SelrowNo + 2 & ":G" & SelrowNo + 15)
                    Dim Chrt As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                    With Chrt
                        .Top = SelRangeDetails2(1).Top
                        .Left = SelRangeDetails2(1).Left
                        .Width = SelRangeDetails2.Width
                        .Height = SelRangeDetails2.Height
                    End With
                End If
            End If
            ' Normal exit: the same cleanup as the other two exits, after the trend sheet (and
            ' chart, if any) is complete.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            ' Any unhandled failure ends the run here. Whatever was written so far stays in place,
            ' and Excel settings are restored so the user is not left with screen updating or
            ' alerts off.
            GlobalVariable1.EndPrb()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        End Try
    End Sub

End Class
