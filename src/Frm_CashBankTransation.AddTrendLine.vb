' Builds a trend report on a new worksheet from the sheet that is active when it runs. It finds
' the group, amount and optional parameter columns by matching header-row captions against the
' DB_Trendline settings. It then turns the amount column into plain values. Next it walks the data
' rows and collects runs of adjacent rows that share the same key. Each run that passes an
' optional percentage-spread filter becomes one row on the new sheet: the key goes on the left and
' the run's amounts follow, transposed. Finally it adds sparklines or a line chart beside those
' rows and closes the form. Only adjacent rows are compared, so the source must already be sorted
' by the key columns.
Imports Microsoft.Office.Interop

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and reads its options from form fields: DB_Trendline5 is the group
    ''' header, DB_Trendline7 the amount header, DB_Trendline9 the optional parameter header,
    ''' DB_Trendline21 the layout, DB_Trendline12 and DB_Trendline13 the spread filter,
    ''' DB_Trendline15 the output kind and DB_Trendline16 the sparkline type, plus
    ''' TrendChartNewsheet and TrendChartPositionBelow. Every exit path turns screen updating and
    ''' alerts back on.
    ''' </summary>
    Protected Sub AddTrendLine()
        Try
            ' Turning screen updating off hides the repeated sheet activations below. Turning
            ' alerts off suppresses Excel prompts during paste and rename. Both flags are restored
            ' in the early "No Records" exit, at the normal end and in the outer Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim DBTrnd As String = ""
            Try
                ' If DB_Trendline9 has no first item, the exception is swallowed and DBTrnd stays
                ' empty. An empty DBTrnd disables the parameter column everywhere below.
                DBTrnd = DB_Trendline9.Item(0).ToString
            Catch ex As Exception
            End Try
            ' The source name and its used-range size are captured before Worksheets.Add, because
            ' adding a sheet makes the new sheet the active one.
            Dim curshtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' lastrow is the used range's row count and serves as the last data row index. Row 1
            ' holds the headers.
            Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim lastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim ActiveFieldRow As Integer = 0
            Dim AmntFieldRow As Integer = 0
            Dim ParamFieldRow As Integer = 0
            Dim Grpbyfieldrow As Integer = 0

            ' The new sheet is inserted right after the source sheet and becomes the ActiveSheet
            ' that the rename below targets.
            Call Globals.ThisAddIn.Application.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Dim TrendLinesheet As String = ""
            ' The candidate name is built from a "TL_" prefix plus the source sheet's name.
            TrendLinesheet = ListOfSheetNames("TL_" & curshtName)

            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' A rejected name is ignored, so the sheet keeps the default name Excel gave
                    ' it.
                    .Name = TrendLinesheet
                End With
            Catch ex As Exception
            End Try
            ' The name is read back instead of using TrendLinesheet, so shtName is correct even
            ' when the rename failed.
            Dim shtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            Dim actfld As String = ""
            Dim amntfld As String = ""
            Dim paramfld As String = ""
            Dim Grpbyfld As String = ""
            ' Scans every header cell in row 1 of the source sheet. If a caption appears more than
            ' once, the last matching column wins. A caption that is never found leaves its index
            ' at 0 and its letter empty.
            For i = 1 To lastCol
                If DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Value Then
                    ActiveFieldRow = i
                    ' Despite the "Row" in their names, these variables hold column numbers. The
                    ' group column serves both as the active field and as the group-by field.
                    Grpbyfieldrow = i
                    ' An absolute address such as "$C$1" splits on "$" into "", "C", "1", so item
                    ' 1 is the column letter "C".
                    actfld = Split(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Address, "$")(1)
                End If
                If DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Value Then
                    AmntFieldRow = i
                    amntfld = Split(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Address, "$")(1)
                End If
                ' The empty check keeps a blank header cell from matching an empty DBTrnd, since a
                ' late-bound comparison of "" with an empty cell is True.
                If DBTrnd <> "" Then
                    If DBTrnd = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Value Then
                        ParamFieldRow = i
                        paramfld = Split(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, i).Address, "$")(1)
                    End If
                End If
                Try
                Catch ex As Exception
                End Try
            Next

            ' Switches back to the source sheet, because the new sheet became active at the Add
            ' call.
            Globals.ThisAddIn.Application.Worksheets(curshtName).Activate()
            Dim UsedRng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            Try
                ' Copying the amount column and pasting only values onto itself replaces formulas
                ' with their results, so the later copies carry fixed numbers. If no amount column
                ' was found, amntfld is empty, the range call fails, and the failure is swallowed.
                Globals.ThisAddIn.Application.Worksheets(curshtName).Columns(amntfld & ":" & amntfld).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(curshtName).Columns(amntfld & ":" & amntfld).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception
            End Try
            Dim LastColAddress As String = UsedRng.Address.ToString
            LastColAddress = LastColAddress.Replace("$", "")
            Dim bline As String = ""
            ' rowlist holds the sheet row numbers of the run being collected and rowqty holds
            ' their amounts. Both are cleared each time a run closes.
            Dim rowlist As New List(Of Integer)
            Dim rowqty As New List(Of Double)
            ' sparkrow counts the output rows written so far. It is incremented before each write,
            ' so the first group lands on row 1 and the output has no header row.
            Dim sparkrow As Integer = 0
            Dim dblVariance As Double = 0

            ' Summary layout: rows are grouped on the group column alone. Each output row holds
            ' the key in column A, then the amounts starting at C for sparklines (leaving B for
            ' the sparkline) or at B for a chart.
            If DB_Trendline21 = "Summary" Then
                ' Each row is compared with the row below it. At j = lastrow the row below is past
                ' the data, which normally differs and so closes the final run.
                For j = 2 To lastrow
                    dblVariance = 0
                    bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(j, Grpbyfieldrow).Value
                    ' When the key matches the next row, the row only joins the run and nothing is
                    ' written yet.
                    If bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(j + 1, Grpbyfieldrow).Value Then
                        rowlist.Add(j)
                        rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(j, AmntFieldRow).Value)
                    Else
                        ' The key changes after this row, so the row is added as the run's last
                        ' member and the run is emitted or dropped.
                        If bline <> Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(j + 1, Grpbyfieldrow).Value Then
                            rowlist.Add(j)
                            rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(j, AmntFieldRow).Value)
                            ' The spread is the range as a percentage of the smallest amount. For
                            ' amounts 80, 100 and 120 it is (120 - 80) * 100 / 80 = 50. A minimum
                            ' of 0 divides by zero in Double arithmetic and gives Infinity, or NaN
                            ' when all amounts are 0. NaN is never greater than the threshold.
                            dblVariance = (rowqty.Max - rowqty.Min) * 100 / rowqty.Min
                            ' With "Variance" selected, a run is written only if it passes the
                            ' threshold. Any other value writes every run.
                            If DB_Trendline12 = "Variance" Then
                                ' A threshold of 0 means no filtering, so every run passes even
                                ' when its spread is NaN.
                                If dblVariance > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                    ' A run's rows are always contiguous because only adjacent
                                    ' rows join it. Copying from its first to its last row
                                    ' therefore copies exactly its amounts.
                                    Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                    sparkrow += 1
                                    ' Column A gets the group key that labels the row.
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                    ' For sparklines the data starts at C so column B stays free
                                    ' to hold the sparkline. For a chart the data starts right
                                    ' after the label, at B.
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("B" & sparkrow).Select()
                                    End If
                                    ' Transpose turns the vertical run into one horizontal row. A
                                    ' run of 3 amounts pasted at C fills C to E. Runs of different
                                    ' lengths give rows of different lengths.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    ' Clearing CutCopyMode ends the copy state before the next run
                                    ' copies again.
                                    Globals.ThisAddIn.Application.CutCopyMode = False

                                End If
                            Else
                                ' Same output as the filtered branch above, but without the
                                ' threshold test.
                                Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                sparkrow += 1
                                Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                If DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                ElseIf DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Range("B" & sparkrow).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Runs that the filter dropped are cleared here too, so the next run
                            ' starts empty.
                            rowqty.Clear()
                            rowlist.Clear()
                            ' Switches back to the source sheet for the next iteration, because
                            ' the output sheet was activated for the paste.
                            Globals.ThisAddIn.Application.Worksheets(curshtName).Activate()
                        End If
                    End If
                Next
                'end if summary
            ElseIf DB_Trendline21 = "Details" Then
                ' Details layout: with a parameter column, runs break whenever the parameter value
                ' or the group value changes. bline holds the parameter value and bline1 the group
                ' value; they go to columns A and B, and the amounts start at D for sparklines or
                ' at C for a chart.
                Dim bline1 As String = ""
                For k = 2 To lastrow
                    ' Without a parameter column, Details falls back to single-key grouping, the
                    ' same as Summary (see the Else branch below).
                    If DBTrnd <> "" Then
                        bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, ParamFieldRow).Value
                        bline1 = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, ActiveFieldRow).Value
                        If bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ParamFieldRow).Value Then
                            ' The row joins the run only when both keys match the next row.
                            If bline1 = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ActiveFieldRow).Value Then
                                rowlist.Add(k)
                                rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, AmntFieldRow).Value)
                            Else
                                ' The parameter value stays the same but the group value changes,
                                ' so the run closes on this row.
                                If bline1 <> Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ActiveFieldRow).Value Then
                                    rowlist.Add(k)
                                    rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, AmntFieldRow).Value)
                                    ' Same percentage spread as in Summary: (max - min) * 100 /
                                    ' min over this run's amounts.
                                    dblVariance = (rowqty.Max - rowqty.Min) * 100 / rowqty.Min
                                    If DB_Trendline12 = "Variance" Then
                                        If dblVariance > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                            sparkrow += 1
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                            ' The second key goes to column B, so the data for
                                            ' sparklines moves to D, leaving C for the sparkline.
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 2).Value = bline1
                                            If DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(shtName).Range("D" & sparkrow).Select()
                                            ElseIf DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If
                                    Else
                                        Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                        sparkrow += 1
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 2).Value = bline1
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("D" & sparkrow).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    ' Both lists reset whether or not the run was written.
                                    rowqty.Clear()
                                    rowlist.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(curshtName).Activate()
                                End If
                            End If
                        Else
                            ' A change in the parameter value closes the run, regardless of the
                            ' group column.
                            If bline <> Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ParamFieldRow).Value Then
                                rowlist.Add(k)
                                rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, AmntFieldRow).Value)
                                ' Same spread test as above, applied to the run that the parameter
                                ' change closed.
                                dblVariance = (rowqty.Max - rowqty.Min) * 100 / rowqty.Min
                                If DB_Trendline12 = "Variance" Then
                                    If dblVariance > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                        sparkrow += 1
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 2).Value = bline1
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("D" & sparkrow).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    ' Unfiltered output for a run closed by a parameter change.
                                    Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                    sparkrow += 1
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 2).Value = bline1
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("D" & sparkrow).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                ' Both lists reset and the source sheet is reactivated before the
                                ' next row.
                                rowqty.Clear()
                                rowlist.Clear()
                                Globals.ThisAddIn.Application.Worksheets(curshtName).Activate()
                            End If
                        End If
                    Else
                        ' Single-key grouping on the group column, using the same A/B/C layout as
                        ' Summary.
                        bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, ActiveFieldRow).Value
                        If bline = Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ActiveFieldRow).Value Then
                            rowlist.Add(k)
                            rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, AmntFieldRow).Value)
                        Else
                            If bline <> Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k + 1, ActiveFieldRow).Value Then
                                rowlist.Add(k)
                                rowqty.Add(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(k, AmntFieldRow).Value)
                                ' Same spread formula. Here the run is closed by a change in the
                                ' group column.
                                dblVariance = (rowqty.Max - rowqty.Min) * 100 / rowqty.Min
                                If DB_Trendline12 = "Variance" Then
                                    If dblVariance > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                        sparkrow += 1
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(shtName).Range("B" & sparkrow).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(curshtName).Range(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(0), AmntFieldRow), Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(rowlist.Item(rowlist.Count - 1), AmntFieldRow)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Activate()

                                    sparkrow += 1
                                    Globals.ThisAddIn.Application.Worksheets(shtName).Cells(sparkrow, 1).Value = bline
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("C" & sparkrow).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(shtName).Range("B" & sparkrow).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                ' Both lists reset, whether or not the run was written.
                                rowqty.Clear()
                                rowlist.Clear()
                                Globals.ThisAddIn.Application.Worksheets(curshtName).Activate()
                            End If
                        End If
                    End If
                Next
            End If
            ' All remaining steps work on the output sheet.
            Globals.ThisAddIn.Application.Worksheets(shtName).Activate()
            Try
                ' An output sheet with no values and no shapes means no run was written. It gets a
                ' message cell and the method returns before any sparkline or chart is built.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(shtName).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            ' Sparklines go into the column left free beside each output row, one sparkline per
            ' row.
            If DB_Trendline15 = "Sparklines" Then
                Dim lastrowsparks As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim sparkrangeEnd As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try
                    ' A used-range address such as "$A$1:$F$4" splits on ":" to "$F$4", and
                    ' removing the "$" signs gives "F4". That cell is the bottom-right corner of
                    ' the data block.
                    sparkrangeEnd = Split(sparkrangeEnd, ":")(1)
                    sparkrangeEnd = sparkrangeEnd.Replace("$", "")
                    If DB_Trendline21 = "Summary" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & sparkrangeEnd).Select()
                        ' The location column is selected last, because the styling below reads
                        ' the new group through Selection.SparklineGroups.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & lastrowsparks).Select()
                        If DB_Trendline16 = "Lines" Then
                            ' The location B1:Bn and the source C1:corner have the same number of
                            ' rows, so each sparkline draws its own row's amounts. Cells past a
                            ' shorter row's end are empty.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & sparkrangeEnd)
                        ElseIf DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & sparkrangeEnd)
                        ElseIf DB_Trendline16 = "WinLoss" Then
                            ' WinLoss maps to xlSparkColumnStacked100, the Excel sparkline type
                            ' for win/loss bars.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & sparkrangeEnd)
                        End If
                    ElseIf DB_Trendline21 = "Details" Then
                        If DBTrnd <> "" Then
                            ' With the parameter column present, columns A and B hold the keys, C
                            ' holds the sparklines and the data starts at D.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & sparkrangeEnd).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & lastrowsparks).Select()
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="D1:" & sparkrangeEnd)
                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="D1:" & sparkrangeEnd)
                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & sparkrangeEnd)
                            End If
                        Else
                            ' Details without a parameter column uses the Summary layout: labels
                            ' in A, sparklines in B, data from C.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & sparkrangeEnd).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & lastrowsparks).Select()
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & sparkrangeEnd)
                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & sparkrangeEnd)
                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrowsparks).SparklineGroups.Add(Type:=Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & sparkrangeEnd)
                            End If
                        End If
                    End If
                    ' Styles the group that the selection holds. A negative TintAndShade darkens
                    ' the theme colour and a positive one lightens it. If no group was added
                    ' because DB_Trendline16 matched none of the three types, the exception is
                    ' swallowed.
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

            ' xlPasteAll brought over source formatting, including borders. Every border kind on
            ' every cell is cleared here.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone
            ' Autofits every column so the labels and the pasted amounts are readable.
            Globals.ThisAddIn.Application.Worksheets(shtName).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(shtName).Cells(1, 1).Select()
            If DB_Trendline15 = "Chart" Then
                ' When set, the chart goes on a copy of the output sheet, leaving the plain table
                ' as it was. The copy becomes the active sheet.
                If TrendChartNewsheet = True Then
                    Dim CSheetname As String = ""
                    Globals.ThisAddIn.Application.Sheets(shtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(shtName))
                    Try
                        ' Excel rejects a name that is taken or longer than 31 characters. The
                        ' fallback appends the current second (0 to 59). A second failure goes to
                        ' the outer Catch.
                        CSheetname = shtName + "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = CSheetname
                    Catch ex As Exception
                        CSheetname = shtName & "_Chart" & CStr(Now.Second)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = CSheetname
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(CSheetname).Activate()
                End If
                ' The chart source is the whole used range of the active sheet, which is either
                ' the copy or the output sheet. Each row is one labelled series.
                Dim Chartlastrc As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(Chartlastrc).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                ' An address given to Application.Range resolves against the active sheet, which
                ' is the sheet selected above.
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Source:=Globals.ThisAddIn.Application.Range(Chartlastrc))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)
                ' False places the chart to the right of the data and True places it below. The
                ' ChartObject is moved and sized to cover a fixed block of cells.
                If TrendChartPositionBelow = False Then

                    ' Despite its name, rowcount holds the used range's column count. The chart
                    ' block starts one column past the data and spans seven columns. With 5 used
                    ' columns the block is F1:L13.
                    Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim addressTL As String = ""
                    Dim addressTL1 As String = ""
                    ' The source sheet is used only to turn a column number into a letter, because
                    ' a cell's address does not depend on which sheet it comes from.
                    addressTL = Split(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, rowcount + 1).Address, "$")(1)
                    addressTL1 = Split(Globals.ThisAddIn.Application.Worksheets(curshtName).Cells(1, rowcount + 7).Address, "$")(1)
                    Dim myRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(addressTL & "1:" & addressTL1 & "13")
                    ' The chart's Parent is its ChartObject container, whose Top, Left, Width and
                    ' Height set the position on the sheet.
                    Dim chtObj As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With chtObj
                        .Top = myRange(1).Top
                        .Left = myRange(1).Left
                        .Width = myRange.Width
                        .Height = myRange.Height
                    End With

                ElseIf TrendChartPositionBelow = True Then
                    ' The chart block leaves one blank row after the data and spans columns A to G
                    ' over 14 rows. With 4 used rows the block is A6:G19.
                    Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim myRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(rowcount + 2) & ":" & "G" & CStr(rowcount + 15))
                    Dim chtObj As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With chtObj
                        .Top = myRange(1).Top
                        .Left = myRange(1).Left
                        .Width = myRange.Width
                        .Height = myRange.Height
                    End With
                End If
            End If
            Call EndPrb()
            ' The normal end restores the Excel flags turned off at the start, then closes the
            ' form.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            ' Any exception not caught by an inner Try ends here. The Excel flags are restored,
            ' the message is shown and the form is closed, so the state matches the normal exit.
            Call EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MsgBox(ex.Message)
            Me.Close()
        End Try
    End Sub

End Class
