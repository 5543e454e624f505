' Builds a trend sheet from the active worksheet. It finds the key and value columns by matching
' row-1 headers, walks the data rows collecting runs of consecutive rows that share a key, and
' pastes each run's values, transposed, into one row of a new sheet placed after the source. A run
' can be dropped when its percent spread does not exceed a threshold. The filled sheet then gets
' either a sparkline group or a chart; borders are cleared and columns autofit. Everything works
' through Excel's active sheet and selection, so the Activate and Select calls must keep their
' order.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Task = Microsoft.Win32.TaskScheduler.Task


Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads its settings from DB_Trendline5, 7, 9, 12, 13, 15, 16 and 21 and from
    ''' TrendChartNewsheet and TrendChartPositionBelow, so these must be set before the call. The
    ''' layout depends on DB_Trendline21 ("Summary" or "Details") and DB_Trendline15 ("Sparklines"
    ''' or "Chart"). Any other DB_Trendline21 value writes no rows and ends in the "No Records
    ''' available" exit.
    ''' </summary>
    Protected Sub AddTrendLine()
        Try
            ' Both flags are switched back on in the "No Records available" exit, at the normal
            ' end and in the outer Catch, so any new exit point must restore them too.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' When this stays empty, no third header is searched and Details mode falls back to
            ' grouping on one key column.
            Dim myResult As String = ""
            Try
                ' Any exception here is swallowed and leaves myResult empty, which switches
                ' Details mode to one-key grouping.
                myResult = DB_Trendline9(0).ToString
            Catch ex As Exception

            End Try
            ' Captured before the new sheet is added, because Worksheets.Add makes the new sheet
            ' active; all later reads of the source go through this name.
            Dim mySheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The row loops run from 2 to this count and the header scan from 1 to the column
            ' count, so the code assumes the data starts at A1 with headers in row 1; a used range
            ' starting lower would cut rows off the end.
            Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim ColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim SrColnum As Integer = 0
            Dim GrpColnum As Integer = 0
            Dim CpColnum As Integer = 0
            Dim AmtColnum As Integer = 0
            ' Adds the output sheet directly after the source and makes it the active sheet.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveSheet)
            Dim SheetString As String = ""
            ' ListOfSheetNames is given "TL_" plus the source name; if renaming to its result
            ' throws, for example for a name over Excel's 31-character limit, the sheet keeps
            ' Excel's default name.
            SheetString = ListOfSheetNames("TL_" & mySheetname)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetString
            Catch ex As Exception

            End Try
            ' Read back from the sheet rather than taken from SheetString, so it is correct even
            ' when the rename failed.
            Dim TLSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim KrStr As String = ""
            Dim IrStr As String = ""
            Dim ValCell As String = ""
            Dim myCell As String = ""
            ' Scans the header row: the DB_Trendline5 header gives the key column, the
            ' DB_Trendline7 header the value column, and the myResult header the extra key column.
            ' When several columns carry the same header, the rightmost wins. A setting with no
            ' matching header leaves its column number at 0; Cells(k, 0) then throws inside the
            ' loops, and the run ends through the outer Catch.
            For n = 1 To ColCount
                If DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Value Then
                    SrColnum = n
                    ' Cell addresses look like "$D$1", so splitting on "$" gives "", "D" and "1",
                    ' and element 1 is the column letter.
                    KrStr = Split(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Address, "$")(1)
                End If
                If DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Value Then
                    GrpColnum = n
                    IrStr = Split(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Address, "$")(1)
                End If
                ' Compared only when set, so an empty myResult cannot match a blank header cell.
                If myResult <> "" Then
                    If myResult = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Value Then
                        CpColnum = n
                        ValCell = Split(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, n).Address, "$")(1)
                    End If
                End If
                Try

                Catch ex As Exception

                End Try

            Next

            ' Reactivated because the copy and paste below go through Selection, which must be on
            ' the source sheet.
            Globals.ThisAddIn.Application.Worksheets(mySheetname).Activate()
            Dim UsedRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            ' Copying the value column and pasting values over itself turns formulas into
            ' constants in the source sheet itself, so the later copies to the output sheet carry
            ' plain numbers. If no header matched DB_Trendline7, IrStr is empty, the range ":" is
            ' invalid and the Catch skips this step.
            Try
                Globals.ThisAddIn.Application.Worksheets(mySheetname).Columns(IrStr & ":" & IrStr).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(mySheetname).Columns(IrStr & ":" & IrStr).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception

            End Try

            Dim myRange As String = UsedRange.Address.ToString
            myRange = myRange.Replace("$", "")

            Dim CompString As String = ""
            ' lst holds the row numbers of the current run and lstvalues its values; both are
            ' cleared each time a run is written out. LiIdx is the last output row written, so the
            ' first run lands on row 1.
            Dim lst As New List(Of Integer)()
            Dim lstvalues As New List(Of Double)()
            Dim LiIdx As Integer = 0
            Dim KrCount As Double = 0
            ' Summary mode groups on the DB_Trendline5 column alone. Rows with the same key must
            ' be adjacent, because a run ends as soon as the next row's key differs; the same key
            ' appearing again later becomes a second output row.
            If DB_Trendline21 = "Summary" Then
                ' On the last row, k + 1 points at the blank row below the data, so the final run
                ' is written unless its own key is blank.
                For k = 2 To RowCount
                    KrCount = 0
                    CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(k, SrColnum).Value
                    ' A key equal to the next row's key only extends the run; nothing is written
                    ' yet.
                    If CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(k + 1, SrColnum).Value Then
                        lst.Add(k)
                        ' The cell value is converted to Double as it is added: an empty cell
                        ' becomes 0, and non-numeric text throws, which ends the whole routine
                        ' through the outer Catch.
                        lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(k, GrpColnum).Value)
                    Else
                        ' Reached when the next key differs; this row is the last of its run, so
                        ' the run is measured and written.
                        If CompString <> Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(k + 1, SrColnum).Value Then
                            lst.Add(k)
                            lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(k, GrpColnum).Value)
                            ' Gives the run's percent spread relative to its smallest value:
                            ' values 80, 90 and 100 give (100 - 80) * 100 / 80 = 25. When the
                            ' minimum is 0, the Double division yields Infinity, or NaN if every
                            ' value is 0; negative values can make the result negative.
                            KrCount = ((lstvalues.Max() - lstvalues.Min()) * 100) / lstvalues.Min()
                            ' In "Variance" mode a run is written only when its spread exceeds the
                            ' DB_Trendline13 threshold or that threshold is 0. With a threshold of
                            ' 25, the example run above (exactly 25) is skipped, and a NaN spread
                            ' is skipped unless the threshold is 0. Any other DB_Trendline12 value
                            ' writes every run.
                            If DB_Trendline12 = "Variance" Then
                                If KrCount > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                    ' Copies the run's value cells. A run is made only of
                                    ' consecutive rows, so its first and last row numbers span
                                    ' exactly the run.
                                    Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                    ' The output sheet must be active before the Select below,
                                    ' because Range.Select works only on the active sheet.
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                    LiIdx += 1
                                    ' Column A gets the run's key. Sparkline output keeps column B
                                    ' free for the sparklines and pastes values from column C;
                                    ' chart output pastes from column B, so the data block sits
                                    ' right next to the labels.
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("B" & LiIdx).Select()
                                    End If
                                    ' Transpose turns the vertical run into a row, so a five-row
                                    ' run fills C to G (or B to F) on output row LiIdx.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    ' Ends Excel's copy mode after each paste, before the next run
                                    ' copies again.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                            Else
                                ' Same output as the filtered branch above, without the threshold
                                ' test.
                                Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                LiIdx += 1
                                Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                If DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                ElseIf DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("B" & LiIdx).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Resets the run buffers and makes the source sheet active again
                            ' before the next row is examined.
                            lstvalues.Clear()
                            lst.Clear()
                            Globals.ThisAddIn.Application.Worksheets(mySheetname).Activate()

                        End If
                    End If
                Next
            ElseIf DB_Trendline21 = "Details" Then
                Dim CompStringMain As String = ""
                For i = 2 To RowCount
                    If myResult <> "" Then
                        ' CompString is the outer key from the myResult column and CompStringMain
                        ' the inner key from the DB_Trendline5 column.
                        CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, CpColnum).Value
                        CompStringMain = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, SrColnum).Value
                        ' When both keys match the next row, the run grows. For keys (X, a), (X,
                        ' a), (X, b), the first two rows form one run and the third starts
                        ' another.
                        If CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, CpColnum).Value Then
                            If CompStringMain = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, SrColnum).Value Then
                                lst.Add(i)
                                lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, GrpColnum).Value)
                            Else
                                ' The outer key continues but the inner key changes, so the run
                                ' for this key pair is closed.
                                If CompStringMain <> Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, SrColnum).Value Then
                                    lst.Add(i)
                                    lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, GrpColnum).Value)
                                    ' Same spread calculation as in Summary mode, over the values
                                    ' collected for this key pair.
                                    KrCount = ((lstvalues.Max() - lstvalues.Min()) * 100) / lstvalues.Min()
                                    If DB_Trendline12 = "Variance" Then
                                        If KrCount > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                            LiIdx += 1
                                            ' The outer key goes in column A and the inner key in
                                            ' column B, so values start one column further right
                                            ' than in Summary mode: D for sparklines, C for chart.
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 2).Value = CompStringMain

                                            If DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("D" & LiIdx).Select()
                                            ElseIf DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If
                                    Else
                                        ' Unfiltered variant of the same two-key output.
                                        Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                        LiIdx += 1
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 2).Value = CompStringMain

                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("D" & LiIdx).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    ' Resets the buffers for the next key pair and reactivates the
                                    ' source sheet.
                                    lstvalues.Clear()
                                    lst.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(mySheetname).Activate()
                                End If
                            End If
                        Else
                            ' A change in the outer key closes the run whatever the inner key
                            ' does; at the last row the blank row below closes it.
                            If CompString <> Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, CpColnum).Value Then
                                lst.Add(i)
                                lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, GrpColnum).Value)
                                ' Spread for the run that ends with the outer key change, computed
                                ' as above.
                                KrCount = ((lstvalues.Max() - lstvalues.Min()) * 100) / lstvalues.Min()
                                If DB_Trendline12 = "Variance" Then
                                    If KrCount > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                        LiIdx += 1
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 2).Value = CompStringMain

                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("D" & LiIdx).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    ' Unfiltered two-key output when DB_Trendline12 is not
                                    ' "Variance".
                                    Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                    LiIdx += 1
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 2).Value = CompStringMain

                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("D" & LiIdx).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                lstvalues.Clear()
                                lst.Clear()
                                Globals.ThisAddIn.Application.Worksheets(mySheetname).Activate()

                            End If
                        End If
                    Else
                        ' Without the extra key column, Details mode groups on the DB_Trendline5
                        ' column alone and produces the Summary layout.
                        CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, SrColnum).Value
                        If CompString = Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, SrColnum).Value Then
                            lst.Add(i)
                            lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, GrpColnum).Value)
                        Else
                            If CompString <> Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i + 1, SrColnum).Value Then
                                lst.Add(i)
                                lstvalues.Add(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(i, GrpColnum).Value)
                                KrCount = ((lstvalues.Max() - lstvalues.Min()) * 100) / lstvalues.Min()
                                If DB_Trendline12 = "Variance" Then
                                    If KrCount > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                        LiIdx += 1
                                        ' Only the single key goes in column A, matching the
                                        ' Summary layout, so the sparkline code below uses columns
                                        ' B and C for this case.
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString


                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("B" & LiIdx).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(mySheetname).Range(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(0), GrpColnum), Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(lst(lst.Count - 1), GrpColnum)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()
                                    LiIdx += 1
                                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(LiIdx, 1).Value = CompString


                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("C" & LiIdx).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TLSheetName).Range("B" & LiIdx).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                ' Clears the buffers and returns to the source sheet for the next
                                ' row.
                                lstvalues.Clear()
                                lst.Clear()
                                Globals.ThisAddIn.Application.Worksheets(mySheetname).Activate()
                            End If
                        End If
                    End If
                Next
            End If
            ' From here on, all work is on the output sheet as the active sheet.
            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Activate()

            Try
                ' An output sheet with no values and no shapes means no run was written, either
                ' because no data matched or because every run was filtered out. This exit
                ' restores the Excel flags but does not call EndPrb and does not close the form.
                ' If CountA throws, the check is skipped and processing continues.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try


            ' Builds one sparkline group for all used rows, in column B (or C for two-key Details
            ' output), fed from the pasted value block to its right.
            If DB_Trendline15 = "Sparklines" Then
                Dim RowCosss As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' The address looks like "$A$1:$H$12". The part after ":" with "$" removed gives
                ' the bottom-right cell, "H12", which closes the source block "C1:H12". A one-cell
                ' used range has no ":", so Split(...)(1) throws and the Catch skips all sparkline
                ' work.
                Dim RangeStr As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try
                    RangeStr = Split(RangeStr, ":")(1)
                    RangeStr = RangeStr.Replace("$", "")
                    If DB_Trendline21 = "Summary" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & RangeStr).Select()
                        ' The second Select leaves the sparkline column selected, and the styling
                        ' after this If block reaches the new group through Selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & RowCosss).Select()

                        If DB_Trendline16 = "Lines" Then
                            ' Each cell in the target column gets one sparkline drawn from the
                            ' matching row of the source block, so both ranges must start at row 1
                            ' and cover the same rows.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkLine, SourceData:="C1:" & RangeStr)
                        Else
                            If DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumn, SourceData:="C1:" & RangeStr)
                            Else
                                If DB_Trendline16 = "WinLoss" Then
                                    ' xlSparkColumnStacked100 is the enumeration value Excel uses
                                    ' for win/loss sparklines.
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & RangeStr)
                                End If
                            End If
                        End If
                    ElseIf DB_Trendline21 = "Details" Then
                        ' With two key columns the labels fill A and B, so sparklines go in C and
                        ' the values start in D.
                        If myResult <> "" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & RangeStr).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & RowCosss).Select()

                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkLine, SourceData:="D1:" & RangeStr)
                            Else
                                If DB_Trendline16 = "Column" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumn, SourceData:="D1:" & RangeStr)
                                Else
                                    If DB_Trendline16 = "WinLoss" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & RangeStr)
                                    End If
                                End If
                            End If
                        Else
                            ' Single-key Details output has the Summary layout, so the sparklines
                            ' go in B, fed from C onward.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & RangeStr).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & RowCosss).Select()

                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkLine, SourceData:="C1:" & RangeStr)
                            Else
                                If DB_Trendline16 = "Column" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumn, SourceData:="C1:" & RangeStr)
                                Else
                                    If DB_Trendline16 = "WinLoss" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & RowCosss).SparklineGroups.Add(Type:=XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & RangeStr)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Styles the first sparkline group in the selection. If DB_Trendline16 matched
                    ' none of "Lines", "Column" or "WinLoss", no group exists, Item(1) throws, and
                    ' the Catch skips the styling.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent2
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.TintAndShade = 0.399975585192419
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.TintAndShade = 0.399975585192419
                Catch ex As Exception

                End Try
            End If
            ' Removes every border on the whole output sheet, including borders brought over by
            ' the xlPasteAll pastes, before the columns are autofit.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeTop).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideVertical).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = Constants.xlNone
            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Columns.AutoFit()
            ' Leaves A1 selected so that, when no new sheet is made, the chart step below starts
            ' from the output sheet's own selection.
            Globals.ThisAddIn.Application.Worksheets(TLSheetName).Cells(1, 1).Select()
            ' Chart output can first duplicate the output sheet and draw the chart on the copy, so
            ' the value sheet stays without a chart.
            If DB_Trendline15 = "Chart" Then


                Dim myStr As String = ""
                If TrendChartNewsheet = True Then
                    Dim NewSheetName As String = ""
                    ' Copying with After places the duplicate next to the output sheet and makes
                    ' it active, so ActiveSheet below refers to the copy.
                    Globals.ThisAddIn.Application.Sheets(TLSheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(TLSheetName))
                    Try
                        NewSheetName = TLSheetName & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
                    Catch ex As Exception
                        ' On a rename failure, such as a name clash, the current seconds (0 to 59)
                        ' are appended, e.g. "TL_Data_Chart37". If that name also fails, the
                        ' exception reaches the outer Catch.
                        NewSheetName = TLSheetName & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(NewSheetName).Activate()
                End If
                ' The chart takes the whole used range, key labels included, as its source.
                myStr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(myStr).Select()
                ' Selecting the new shape makes it ActiveChart, which every following chart call
                ' relies on.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = 4
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Globals.ThisAddIn.Application.Range(myStr))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)
                ' Right-side placement covers seven columns starting one past the used range, rows
                ' 1 to 13. With 10 used columns, the chart spans K1:Q13.
                If TrendChartPositionBelow <> True Then
                    Dim ColNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim StrPosition As String = ""
                    Dim StrPosition2 As String = ""


                    ' Only the column letter of this address is used; letters are the same on
                    ' every sheet, so reading it from the source sheet gives the right position on
                    ' the output sheet.
                    StrPosition = Split(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, (ColNo + 1)).Address, "$")(1)

                    StrPosition2 = Split(Globals.ThisAddIn.Application.Worksheets(mySheetname).Cells(1, (ColNo + 7)).Address, "$")(1)
                    Dim myRng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(StrPosition & "1" & ":" & StrPosition2 & "13")
                    ' ActiveChart.Parent is the ChartObject container; its Top, Left, Width and
                    ' Height fix where the chart sits on the sheet.
                    Dim myChart As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent


                    With myChart
                        .Top = myRng(1).Top
                        .Left = myRng(1).Left
                        .Width = myRng.Width
                        .Height = myRng.Height
                    End With
                ElseIf TrendChartPositionBelow = True Then
                    ' Below placement covers columns A to G for 14 rows, starting two rows under
                    ' the used range. With 20 used rows, the chart spans A22:G35.
                    Dim RowCosss As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim myRng As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & (RowCosss + 2) & ":" & "G" & (RowCosss + 15))
                    Dim myChart As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With myChart
                        .Top = myRng(1).Top
                        .Left = myRng(1).Left
                        .Width = myRng.Width
                        .Height = myRng.Height
                    End With
                End If

            End If
            ' The outer Catch repeats these same closing steps, so a failure anywhere above ends
            ' with EndPrb, restored flags and a closed form.
            EndPrb()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        End Try

    End Sub

End Class
