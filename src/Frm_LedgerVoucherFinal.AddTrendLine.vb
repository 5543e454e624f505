' Builds a trend report from the active worksheet of the Excel add-in that hosts this form.
' AddTrendLine finds the key, amount and optional second-key columns by their row-1 headers. It
' then walks the data rows, collecting runs of adjacent rows whose keys are equal, and pastes each
' run's amounts transposed into one row of a new sheet, optionally only when the run's percentage
' spread exceeds a threshold. The new sheet then gets either sparklines beside each row or a line
' chart over the whole block, placed right of or below the data. Every exit path restores Excel's
' screen updating and alerts, calls GlobalVariable1.EndPrb and closes the form.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Net.NetworkInformation

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Much of this method acts on Excel's active sheet and current selection, so the Activate and
    ''' Select calls between the source and target sheets must keep their order. Rows are grouped
    ''' only when they are adjacent. A key that reappears further down therefore starts a second
    ''' output row instead of joining the first.
    ''' </summary>
    Protected Sub AddTrendLine()
        Try
            ' Both are switched off so the many sheet switches, selections and pastes below are
            ' not redrawn and raise no prompts; every exit path switches them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim SuccessCell As String = ""
            ' Any failure reading the first element of DB_Trendline9 leaves SuccessCell empty. An
            ' empty SuccessCell turns off the second-key grouping in Details mode and the
            ' one-column shift of the output layout.
            Try
                SuccessCell = DB_Trendline9(0).ToString
            Catch ex As Exception
            End Try
            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' These counts are taken from the source before the new sheet is added. TotalRows is
            ' used directly as the last data row and TotalColumns as the last header column.
            Dim TotalRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim TotalColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' An index of 0 means the header was not found. Cells(i, 0) is not a valid cell, so
            ' using such an index later throws into the outer Catch.
            Dim DateColIndex As Integer = 0
            Dim AmtColIndex As Integer = 0
            Dim SuccessColIndex As Integer = 0
            Dim DescColIndex As Integer = 0
            ' Worksheets.Add leaves the new sheet active, which is why the rename and the
            ' TransSheetName read below go through ActiveSheet.
            Globals.ThisAddIn.Application.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Dim SheetName As String = ""


            SheetName = GlobalVariable1.ListOfSheetNames("TL_" & ActiveSheetName)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception

            End Try
            ' The name is read back from the sheet because a swallowed rename failure leaves
            ' Excel's default name in place. All later output writes go through TransSheetName.
            Dim TransSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim DateCell As String = ""
            Dim AmtCell As String = ""
            Dim SuccessCellD As String = ""
            Dim DescCellD As String = ""
            ' Scans row 1 of the source for header text. Each column letter comes from the
            ' absolute address: Cells(1, 3).Address() is $C$1, which splits on $ into "", "C" and
            ' "1", so element 1 is C. When a header appears twice, the rightmost match wins
            ' because later matches overwrite earlier ones.
            For i As Integer = 1 To TotalColumns
                ' The DB_Trendline5 column fills both DateColIndex and DescColIndex. It is the
                ' grouping key in Summary mode and the inner key in Details mode.
                If DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Value Then
                    DateColIndex = i
                    DescColIndex = i
                    DateCell = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Address(), "$")(1)
                End If
                If DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Value Then
                    AmtColIndex = i
                    AmtCell = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Address(), "$")(1)

                End If

                ' This search runs only when SuccessCell is non-empty. Details mode reads
                ' SuccessColIndex only under the same condition.
                If SuccessCell <> "" Then
                    If SuccessCell = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Value Then
                        SuccessColIndex = i
                        SuccessCellD = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, i).Address(), "$")(1)
                    End If

                End If

                Try
                Catch ex As Exception

                End Try

            Next
            ' Returns to the source sheet, because the added sheet is still active and a range can
            ' only be selected on the active sheet.
            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
            Dim UsedRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            ' Pastes the amount column over itself as values, which replaces any formulas in that
            ' column of the source sheet with their current results. Later copies of amounts
            ' therefore carry values. If AmtCell is empty because no header matched, this block
            ' fails silently.
            Try
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Columns(AmtCell & ":" & AmtCell).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Columns(AmtCell & ":" & AmtCell).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception
            End Try
            Dim UsedCell As String = UsedRange.Address(, , XlReferenceStyle.xlA1).ToString
            UsedCell = UsedCell.Replace("$", "")
            Dim AmtValue As String = ""
            ' RowList and AmountList hold the current run of adjacent rows that share a key. Both
            ' are emptied each time a run is closed and written out.
            Dim RowList As New List(Of Integer)
            Dim AmountList As New List(Of Double)
            ' CounterNewSheet is the last output row written on the target sheet. Starting at 0
            ' puts the first run in row 1, so the output has no header row.
            Dim CounterNewSheet As Integer = 0
            Dim VarianceValue As Double = 0
            ' Summary groups on the DB_Trendline5 column alone. Any DB_Trendline21 value other
            ' than Summary or Details writes nothing and ends in the No Records available path
            ' below.
            If DB_Trendline21 = "Summary" Then
                ' Row i is compared with row i + 1, so the last data row is compared with the
                ' blank row after it and always closes the final run. Example: keys A, A, B in
                ' rows 2 to 4 give a run of rows 2 and 3 that closes at row 3, and a run of row 4
                ' that closes at row 4.
                For i As Integer = 2 To TotalRows

                    VarianceValue = 0


                    ' Despite its name, AmtValue holds the key text here; that text is written
                    ' into column A of the output row.
                    AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, DescColIndex).Value
                    If AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DescColIndex).Value Then
                        RowList.Add(i)
                        AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)
                    Else


                        If AmtValue <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DescColIndex).Value Then
                            RowList.Add(i)
                            AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)

                            ' Spread as a percentage of the run's smallest amount. Example:
                            ' amounts 80, 95 and 100 give (100 - 80) * 100 / 80 = 25, and a
                            ' one-row run gives 0. With a minimum of 0 the Double division gives
                            ' infinity, or NaN when every amount is 0. A negative minimum flips
                            ' the sign.
                            VarianceValue = (AmountList.Max() - AmountList.Min()) * 100 / AmountList.Min()
                            ' In Variance mode a run is written only when its spread is strictly
                            ' above DB_Trendline13, or whenever DB_Trendline13 is 0. With a
                            ' threshold of 20, a spread of 25 is written and a spread of 20 is
                            ' not. NaN never compares greater, so an all-zero run appears only
                            ' with a threshold of 0. In any other mode every run is written and
                            ' VarianceValue is ignored.
                            If DB_Trendline12 = "Variance" Then

                                If VarianceValue > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                    ' The rows of a run are adjacent, so the block from the first
                                    ' to the last listed row of the amount column is exactly the
                                    ' run's amounts.
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                    CounterNewSheet = CounterNewSheet + 1
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                    ' For sparklines, column B is left empty for the sparkline
                                    ' group added later, so amounts start in C. For a chart they
                                    ' start in B.
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("B" & CounterNewSheet).Select()
                                    End If
                                    ' Transpose turns the vertical block of amounts into one
                                    ' horizontal row starting at the selected cell, with one
                                    ' column per source row.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                    ' Ends copy mode before the next run copies a new block.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                            Else
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                CounterNewSheet = CounterNewSheet + 1
                                Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                If DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                ElseIf DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("B" & CounterNewSheet).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If

                            ' The run lists are emptied so the next row starts a new run, and the
                            ' source sheet is made active again for the following rows.
                            AmountList.Clear()
                            RowList.Clear()
                            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()

                        End If
                    End If

                Next
            ElseIf DB_Trendline21 = "Details" Then
                ' With SuccessCell set, a group is keyed on the pair of the SuccessColIndex and
                ' DateColIndex columns, and a change in either closes it. Column A gets the first
                ' key and column B the second, so the amounts shift one column right: D for
                ' sparklines, C for a chart. Without SuccessCell the grouping matches Summary, on
                ' the same DB_Trendline5 column.
                Dim SeriesDescValue As String = ""
                ' Each close-out below writes its run the same way Summary does. With SuccessCell
                ' set, the inner key from DateColIndex also goes into column B.
                For i As Integer = 2 To TotalRows
                    If SuccessCell <> "" Then
                        ' AmtValue takes the outer key from the SuccessCell column, and
                        ' SeriesDescValue takes the inner key from the DB_Trendline5 column.
                        AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, SuccessColIndex).Value
                        SeriesDescValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, DateColIndex).Value
                        ' When both keys equal the next row's, the run grows. When the outer key
                        ' is equal but the inner key differs, the run closes here.
                        If AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, SuccessColIndex).Value Then
                            If SeriesDescValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DateColIndex).Value Then
                                RowList.Add(i)
                                AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)
                            Else

                                If SeriesDescValue <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DateColIndex).Value Then
                                    RowList.Add(i)
                                    AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)

                                    ' Same percentage spread as in Summary, computed over this run
                                    ' only.
                                    VarianceValue = (AmountList.Max() - AmountList.Min()) * 100 / AmountList.Min()
                                    If DB_Trendline12 = "Variance" Then
                                        If VarianceValue > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                            CounterNewSheet = CounterNewSheet + 1

                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                            ' Column B holds the inner key, which is why amounts
                                            ' begin one column further right than in Summary.
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 2).Value = SeriesDescValue
                                            If DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("D" & CounterNewSheet).Select()
                                            ElseIf DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                            End If

                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If
                                    Else
                                        ' Outside Variance mode every run is written, regardless
                                        ' of its spread.
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                        CounterNewSheet = CounterNewSheet + 1

                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 2).Value = SeriesDescValue
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("D" & CounterNewSheet).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                        End If

                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    ' Emptying the lists here means the next row, even with the
                                    ' same outer key, opens a new run.
                                    AmountList.Clear()
                                    RowList.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                                End If
                            End If
                        Else

                            ' A change in the outer key closes the run whatever the inner key
                            ' does, so no run ever spans two outer keys.
                            If AmtValue <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, SuccessColIndex).Value Then
                                RowList.Add(i)
                                AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)

                                ' The run closed by an outer-key change is judged by the same
                                ' spread and threshold rule.
                                VarianceValue = (AmountList.Max() - AmountList.Min()) * 100 / AmountList.Min()
                                If DB_Trendline12 = "Variance" Then
                                    If VarianceValue > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                        CounterNewSheet = CounterNewSheet + 1

                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 2).Value = SeriesDescValue
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("D" & CounterNewSheet).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                        End If

                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                    CounterNewSheet = CounterNewSheet + 1

                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 2).Value = SeriesDescValue
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("D" & CounterNewSheet).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                    End If

                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                ' Resets the run and returns to the source sheet, as in the
                                ' inner-key close-out above.
                                AmountList.Clear()
                                RowList.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                            End If
                        End If

                    Else
                        ' Without a second key, the grouping runs on the DB_Trendline5 column,
                        ' with the key in A and amounts from C for sparklines or from B for a
                        ' chart.
                        AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, DateColIndex).Value
                        If AmtValue = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DateColIndex).Value Then
                            RowList.Add(i)
                            AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)
                        Else


                            If AmtValue <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i + 1, DateColIndex).Value Then
                                RowList.Add(i)
                                AmountList.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(i, AmtColIndex).Value)

                                ' Same spread and threshold test as in Summary.
                                VarianceValue = (AmountList.Max() - AmountList.Min()) * 100 / AmountList.Min()
                                If DB_Trendline12 = "Variance" Then

                                    If VarianceValue > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                        CounterNewSheet = CounterNewSheet + 1
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("B" & CounterNewSheet).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(0), AmtColIndex), Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(RowList(RowList.Count - 1), AmtColIndex)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
                                    CounterNewSheet = CounterNewSheet + 1
                                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(CounterNewSheet, 1).Value = AmtValue
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("C" & CounterNewSheet).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TransSheetName).Range("B" & CounterNewSheet).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                ' Run reset and return to the source sheet for the next row.
                                AmountList.Clear()
                                RowList.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                            End If
                        End If


                    End If


                Next
            End If
            ' The target sheet must be active because the emptiness check, the sparklines, the
            ' border clearing and the chart below all use ActiveSheet or Selection.
            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Activate()
            Try
                ' CountA over the used range is 0 only when no run was written. In that case A1
                ' gets a message and the method ends early, with the same restore-and-close steps
                ' as the normal end. An error inside this check is swallowed and processing
                ' continues.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(1, 1).Value = "No Records available"
                    GlobalVariable1.EndPrb()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            If DB_Trendline15 = "Sparklines" Then
                Dim TotalRowSheetA As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' The used range address looks like $A$1:$F$10. The part after the colon, with $
                ' removed, gives F10, the bottom-right corner. A single-cell address has no colon,
                ' so taking element 1 throws and the Catch skips all sparkline work.
                Dim UsedCellA As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address()
                Try
                    UsedCellA = Split(UsedCellA, ":")(1)
                    UsedCellA = UsedCellA.Replace("$", "")
                    If DB_Trendline21 = "Summary" Then
                        ' Data runs from C1 to the corner, and one sparkline per row goes in
                        ' column B. With a used range ending at F10, B3's sparkline draws C3
                        ' through F3.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & UsedCellA).Select()
                        ' This last Select leaves the sparkline location selected; the styling
                        ' below reaches the new group through Selection.SparklineGroups.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TotalRowSheetA).Select()
                        If DB_Trendline16 = "Lines" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & UsedCellA)

                        ElseIf DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & UsedCellA)

                        ElseIf DB_Trendline16 = "WinLoss" Then
                            ' xlSparkColumnStacked100 is Excel's win/loss sparkline type.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & UsedCellA)

                        End If
                    ElseIf DB_Trendline21 = "Details" Then
                        ' With the second key, columns A and B hold keys, so sparklines go in
                        ' column C and their data starts at D, matching the paste column used
                        ' above.
                        If SuccessCell <> "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & UsedCellA).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & TotalRowSheetA).Select()
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "D1:" & UsedCellA)

                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "D1:" & UsedCellA)

                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "D1:" & UsedCellA)

                            End If
                        Else
                            ' Without the second key the layout is the same as Summary: sparklines
                            ' in B, data from C.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & UsedCellA).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TotalRowSheetA).Select()
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & UsedCellA)

                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & UsedCellA)

                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & TotalRowSheetA).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & UsedCellA)

                            End If
                        End If
                    End If


                    ' Styles the first sparkline group on the current selection, which is the
                    ' group just added. If DB_Trendline16 matched none of the three types, no
                    ' group exists, Item(1) throws, and the Catch leaves the sheet without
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


            ' Selects the whole target sheet and sets every border type to none: both diagonals,
            ' the four outer edges and the inside lines.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone

            ' Autofit sizes columns to the keys and amounts, and selecting A1 replaces the
            ' whole-sheet selection.
            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(TransSheetName).Cells(1, 1).Select()
            If DB_Trendline15 = "Chart" Then
                If TrendChartNewsheet = True Then
                    Dim ChartSheet As String = ""
                    ' The copy becomes the active sheet. The chart below is therefore drawn on the
                    ' copy, and the target sheet keeps only the data.
                    Globals.ThisAddIn.Application.Sheets(TransSheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(TransSheetName))
                    Try
                        ChartSheet = TransSheetName & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ChartSheet

                    Catch ex As Exception
                        ' If the first name fails, for example because it is already in use, the
                        ' current second (0 to 59) is appended. If that name also fails, the
                        ' exception goes to the outer Catch.
                        ChartSheet = TransSheetName & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ChartSheet

                    End Try
                    Globals.ThisAddIn.Application.Worksheets(ChartSheet).Activate()

                End If


                ' The chart source is the whole used range of the active sheet, key columns
                ' included. The unqualified Application.Range in SetSourceData resolves against
                ' that same active sheet.
                Dim MainDatasheet As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address()
                Globals.ThisAddIn.Application.ActiveSheet.Range(MainDatasheet).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart().Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = XlChartType.xlLine

                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Source:=Globals.ThisAddIn.Application.Range(MainDatasheet))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)

                ' Puts the chart in a block 7 columns wide and 13 rows high, starting one column
                ' right of the used range. Example: a 6-column used range gives LastCol 6, the
                ' letters G and M, and the block G1:M13. The letters come from addresses of
                ' source-sheet cells, which serves only to turn column numbers into letters; the
                ' block itself is on the active sheet.
                If TrendChartPositionBelow = False Then
                    Dim LastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count()
                    Dim LastColumn1 As String = ""
                    Dim LastColumn As String = ""
                    LastColumn1 = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, LastCol + 1).Address(), "$")(1)

                    LastColumn = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, LastCol + 7).Address(), "$")(1)

                    Dim tableRange As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(LastColumn1 & "1:" & LastColumn & "13")

                    ' The chart's Parent is its ChartObject. Setting that object's Top, Left,
                    ' Width and Height makes the chart cover the block exactly.
                    Dim chartob As Microsoft.Office.Interop.Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With chartob
                        .Top = tableRange(1).Top
                        .Left = tableRange(1).Left
                        .Width = tableRange.Width
                        .Height = tableRange.Height
                    End With
                ElseIf TrendChartPositionBelow = True Then
                    ' Below the data, the chart fills a block 7 columns wide and 14 rows high,
                    ' with one blank row under the data. Example: 10 used rows give A12:G25.
                    Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                    Dim tableRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow + 2 & ":G" & LastRow + 15)
                    Dim chartob As Microsoft.Office.Interop.Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With chartob
                        .Top = tableRange(1).Top
                        .Left = tableRange(1).Left
                        .Width = tableRange.Width
                        .Height = tableRange.Height
                    End With

                End If

            End If
            ' Normal end, with the same restore-and-close steps as the early exit and the Catch.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()

        Catch ex As Exception
            ' Errors not handled locally end here, for example a column index of 0 left by a
            ' missing header. Whatever output sheets were already created stay in the workbook as
            ' they are.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()

        End Try

    End Sub

End Class
