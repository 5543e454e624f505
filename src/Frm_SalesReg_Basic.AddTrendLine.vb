' Builds a trend sheet from the active worksheet. Rows are grouped into consecutive runs that
' share a key column, or a pair of key columns in Details mode, and each run's values from the
' value column are copied, transposed, into one row of a new sheet beside its key. Runs can be
' filtered by the percentage spread between their largest and smallest value. The new sheet then
' gets either a sparkline per row or one line chart, optionally on a copy of the sheet and placed
' to the right of or below the data. Settings come from the DB_Trendline fields and
' GlobalVariable1 flags, and the form closes when the work ends or fails.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Reflection
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic.Interaction
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on whichever sheet is active when called and leaves the trend sheet, or its chart
    ''' copy, active. Any exception goes to the outer Catch, which puts the Y formulas back and
    ''' turns Excel's screen and alert settings on again before showing the message and closing the
    ''' form.
    ''' </summary>
    Protected Sub AddTrendLine()
        ' These hold the source Y cells and their formulas, so both the normal path and the Catch
        ' can restore them. They stay Nothing when the Y header is not found, and then both
        ' restore steps skip.
        Dim savedYRange As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim savedYFormulas As Object = Nothing
        Try
            ' Screen updating and alerts are switched off for the many sheet switches, selections
            ' and pastes below. Every exit path in this method turns them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' An empty name means there is no outer grouping column. The header search and the
            ' Details branch test for "" to fall back to one-key grouping.
            Dim LastFilName As String = ""

            Try
                ' Any failure reading DB_Trendline9(0) is ignored and leaves the name empty.
                LastFilName = DB_Trendline9(0).ToString
            Catch ex As Exception
            End Try
            Dim i As Integer
            Dim ActiveCellSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' The used-range counts serve directly as the last data row and the last header
            ' column. The source table is therefore expected to start at cell A1, with headers in
            ' row 1.
            Dim nLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim nFirstCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim ColNum As Integer = 0
            Dim YColNum As Integer = 0
            Dim XColNum As Integer = 0
            Dim TloY As Integer = 0

            ' Worksheets.Add inserts the trend sheet right after the source and makes it the
            ' active sheet. The rename and the TrendSheet read below rely on that.
            Globals.ThisAddIn.Application.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveSheet)
            Dim sheetname As String = ""

            ' The new name comes from GlobalVariable1.ListOfSheetNames, given "TL_" plus the
            ' source sheet name.
            sheetname = GlobalVariable1.ListOfSheetNames("TL_" & ActiveCellSheet)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Catch ex As Exception
            End Try


            ' If the rename failed, the sheet keeps Excel's default name. TrendSheet is read back
            ' from the sheet itself, so later code finds it either way.
            Dim TrendSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name


            Dim colm As String = ""
            Dim Ycolm As String = ""
            Dim Xcolm As String = ""
            Dim TloCol As String = ""


            '---------------------****----------------------------------------
            'Code to feed data into dynamic shett
            '---------------------****----------------------------------------

            For i = 1 To nFirstCol
                ' The header row is scanned once for the three names: DB_Trendline5 gives the
                ' grouping column, DB_Trendline7 the value column and LastFilName the optional
                ' outer column. If a header repeats, the rightmost match wins. A header that is
                ' never found leaves its index at 0 and its letter empty.
                If Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Value = DB_Trendline5 Then
                    ColNum = i
                    ' The column letter is taken from the absolute address. For example, "$D$1"
                    ' splits on "$" into "", "D" and "1", so element 1 is "D".
                    colm = Split(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Address, "$")(1)
                End If
                If Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Value = DB_Trendline7 Then
                    YColNum = i
                    Ycolm = Split(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Address, "$")(1)
                End If
                ' The outer column is only looked up when a name was supplied.
                If LastFilName = "" Then
                Else
                    If Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Value = LastFilName Then
                        XColNum = i
                        Xcolm = Split(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, i).Address, "$")(1)
                    End If
                End If
                Try
                Catch ex As Exception

                End Try
            Next
            ' Adding the trend sheet activated it, so the source is reactivated before its columns
            ' are selected. Selecting a column only works on the active sheet.
            Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Activate()
            Dim tempRange As Microsoft.Office.Interop.Excel.Range
            ' The source used range limits the saved Y cells to rows that hold data, rather than
            ' the whole column.
            tempRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange

            Try
                ' Pasting the Y column onto itself as values replaces formulas with constants in
                ' the source sheet while the groups are copied, so later copies carry numbers
                ' rather than shifted formulas. The original formulas are put back afterwards. If
                ' the Y header was not found, Ycolm is empty and the error is swallowed.
                savedYRange = Globals.ThisAddIn.Application.Intersect(tempRange, Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Columns(Ycolm & ":" & Ycolm))
                ' Range.Formula on a multi-cell range returns an array of formula strings.
                ' Assigning that array back later rewrites each cell's formula in place.
                If savedYRange IsNot Nothing Then savedYFormulas = savedYRange.Formula
                Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Columns(Ycolm & ":" & Ycolm).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Columns(Ycolm & ":" & Ycolm).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
                                SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception
            End Try

            Dim Lrow As String = tempRange.Address.ToString
            Lrow = Lrow.Replace("$", "")

            Dim Lastrow As String = ""
            ' LastPramValue and lastPramInt hold the row numbers and Y values of the current run
            ' of equal keys. They grow together and are cleared after each run is written.
            Dim LastPramValue As New List(Of Integer)
            Dim lastPramInt As New List(Of Double)
            ' j11 counts the rows written to the trend sheet, so the first run lands in row 1.
            Dim j11 As Integer = 0
            Dim tempVr As Double = 0
            '---------------------------------------------------------------------
            '-----------------------SUMMARY-------------------------------------
            '---------------------------------------------------------------------
            If DB_Trendline21 = "Summary" Then
                ' Data starts in row 2, below the headers, and each row is compared with the row
                ' after it.
                For row As Integer = 2 To nLastRow
                    tempVr = 0
                    ' The key is held as a String, so numeric and blank cells are compared as
                    ' text, and a blank next cell reads as an empty string. Rows must already be
                    ' ordered so equal keys sit together. A key that reappears later starts a
                    ' second run and a second output row.
                    Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, ColNum).Value
                    ' A row whose next row carries the same key only extends the run. On the last
                    ' data row, the next row lies past the used range, so a non-blank key closes
                    ' the final run there.
                    If Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then

                        LastPramValue.Add(row)
                        ' A blank Y cell adds 0. A text value that cannot convert to Double throws
                        ' into the outer Catch.
                        lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)

                    Else
                        ' This test is the opposite of the one above, so every row that does not
                        ' extend the run ends it here.
                        If Lastrow <> Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then

                            LastPramValue.Add(row)
                            lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)
                            ' This is the run's spread as a percentage of its smallest value. For
                            ' values 80, 100 and 120 it is (120 - 80) * 100 / 80 = 50. Double
                            ' arithmetic gives infinity for a zero minimum, or NaN when every
                            ' value is zero, rather than raising an error.
                            tempVr = (lastPramInt.Max - lastPramInt.Min) * 100 / lastPramInt.Min


                            ' In Variance mode a run is written only when its spread exceeds
                            ' DB_Trendline13. A threshold of 0 writes every run, including one
                            ' with a NaN spread, which fails any greater-than test.
                            If DB_Trendline12 = "Variance" Then
                                If tempVr > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                    ' A run's rows are contiguous, so copying from its first to
                                    ' its last row number covers exactly its Y cells.
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                    ' The trend sheet must be active before a cell on it can be
                                    ' selected as the paste target.
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                    j11 = j11 + 1
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow

                                    ' Sparklines mode leaves column B empty to hold the sparkline,
                                    ' so values start in C. Chart mode puts them in B, next to the
                                    ' key in A.
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("B" & j11).Select()
                                    End If
                                    ' Transpose turns the run's vertical cells into a horizontal
                                    ' row, one column per source row, so runs of different lengths
                                    ' give rows of different widths.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                            SkipBlanks:=False, Transpose:=True)
                                    ' Clearing the copy mode ends the pending copy before the next
                                    ' run copies again.
                                    Globals.ThisAddIn.Application.CutCopyMode = False

                                End If
                            Else


                                ' Outside Variance mode every run is written, with the same layout
                                ' as the filtered path.
                                Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()

                                Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                j11 = j11 + 1
                                Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow

                                If DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                ElseIf DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("B" & j11).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                            SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Both lists are emptied so the next run starts fresh. The source
                            ' sheet is made active again for the following rows.
                            lastPramInt.Clear()
                            LastPramValue.Clear()
                            Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Activate()
                        End If

                    End If
                Next


                '---------------------------------------------------------------------
                '-----------------------DETAILS-------------------------------------
                '---------------------------------------------------------------------
            ElseIf DB_Trendline21 = "Details" Then
                ' With an outer column, Details mode groups by two keys: the LastFilName column
                ' outermost and the DB_Trendline5 column inside it. A run ends when either key
                ' changes on the next row. Without an outer column, it falls back to the one-key
                ' grouping of Summary mode. tempsub holds the inner key of the current row.
                Dim tempsub As String = ""

                For row As Integer = 2 To nLastRow
                    If Not LastFilName = "" Then


                        ' In this branch Lastrow holds the outer key, read from the LastFilName
                        ' column.
                        Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, XColNum).Value
                        tempsub = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, ColNum).Value
                        If Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, XColNum).Value Then
                            ' Both keys match the next row, so this row only extends the run.
                            If tempsub = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then
                                LastPramValue.Add(row)
                                lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)

                            Else
                                ' The outer key stays the same but the inner key changes, so the
                                ' run for this pair of keys ends here.
                                If tempsub <> Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then
                                    LastPramValue.Add(row)
                                    lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)

                                    ' The spread is computed as in Summary mode, over the values
                                    ' of this pair's run.
                                    tempVr = (lastPramInt.Max - lastPramInt.Min) * 100 / lastPramInt.Min

                                    If DB_Trendline12 = "Variance" Then
                                        ' The threshold rule is the same as in Summary mode,
                                        ' applied to each pair of keys.
                                        If tempVr > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                            Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                            j11 = j11 + 1
                                            ' Two-key rows put the outer key in A and the inner
                                            ' key in B, which moves values one column right: to D
                                            ' for Sparklines, keeping C free for the sparkline,
                                            ' and to C for Chart.
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 2).Value = tempsub
                                            If DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("D" & j11).Select()
                                            ElseIf DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                    SkipBlanks:=False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False

                                        End If
                                    Else
                                        ' Unfiltered writes use the same two-key layout.
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                        j11 = j11 + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 2).Value = tempsub
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("D" & j11).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    lastPramInt.Clear()
                                    LastPramValue.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Activate()

                                End If

                            End If
                        Else
                            ' The outer key changes on the next row, which ends the run whatever
                            ' the inner key does. tempsub still holds this row's inner key, so the
                            ' output row gets the key pair of the run just closed.
                            If Lastrow <> Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, XColNum).Value Then
                                LastPramValue.Add(row)
                                lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)

                                ' This is the spread of the run that closes on the outer key
                                ' change.
                                tempVr = (lastPramInt.Max - lastPramInt.Min) * 100 / lastPramInt.Min

                                If DB_Trendline12 = "Variance" Then
                                    If tempVr > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                        j11 = j11 + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 2).Value = tempsub
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("D" & j11).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False

                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                    j11 = j11 + 1
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 2).Value = tempsub
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("D" & j11).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                            SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                lastPramInt.Clear()
                                LastPramValue.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Activate()

                            End If

                        End If
                    Else
                        ' With no outer column, this loop behaves as Summary mode does: the key
                        ' goes in A and the values start in B or C.
                        Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, ColNum).Value
                        If Lastrow = Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then

                            LastPramValue.Add(row)
                            lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)

                        Else
                            If Lastrow <> Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row + 1, ColNum).Value Then

                                LastPramValue.Add(row)
                                lastPramInt.Add(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(row, YColNum).Value)
                                ' Same spread formula, so the example above applies here as well.
                                tempVr = (lastPramInt.Max - lastPramInt.Min) * 100 / lastPramInt.Min

                                If DB_Trendline12 = "Variance" Then
                                    If tempVr > DB_Trendline13 Or DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                        j11 = j11 + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow

                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("B" & j11).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False

                                    End If
                                Else

                                    Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Range(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(0), YColNum), _
                                        Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(LastPramValue(LastPramValue.Count - 1), YColNum)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

                                    j11 = j11 + 1
                                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(j11, 1).Value = Lastrow

                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("C" & j11).Select()
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendSheet).Range("B" & j11).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                    SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                lastPramInt.Clear()
                                LastPramValue.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Activate()
                            End If
                        End If
                    End If
                Next

            End If



            ' The source Y column gets its formulas back once all runs are copied. The Catch does
            ' the same on failure.
            If savedYRange IsNot Nothing Then savedYRange.Formula = savedYFormulas

            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Activate()

            Try
                ' A trend sheet with no filled cells and no shapes means no run was written, for
                ' example when every spread was at or below the threshold. The sheet then only
                ' gets a notice, and the method returns before the sparkline, border, chart and
                ' close steps. A failure of this test is ignored and work continues.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange()) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then

                    Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception

            End Try


            If DB_Trendline15 = "Sparklines" Then

                ' The bottom-right cell of the trend sheet's used range fixes the data block. For
                ' example, "$A$1:$F$12" gives "F12", so sparkline data covers C1:F12 and one
                ' sparkline goes in each of B1:B12.
                Dim nLastRowtemp1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim rangeTemp As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try
                    ' A single-cell used range has no colon, so this split throws and the Catch
                    ' skips all sparkline work.
                    rangeTemp = Split(rangeTemp, ":")(1)
                    rangeTemp = rangeTemp.Replace("$", "")
                    '----------------------------------------------------------------------------
                    If DB_Trendline21 = "Summary" Then
                        ' Only the second Select matters. It leaves the location column selected,
                        ' and the styling below reaches the new group through Selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & rangeTemp).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & nLastRowtemp1).Select()

                        ' SparklineGroups.Add is called on the location range and takes the spark
                        ' type and the source data address, giving one sparkline per location
                        ' cell, fed by the data in the same row.
                        If DB_Trendline16 = "Lines" Then
                            'apply line chart
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & rangeTemp)

                        ElseIf DB_Trendline16 = "Column" Then
                            'apply line column
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & rangeTemp)

                        ElseIf DB_Trendline16 = "WinLoss" Then
                            'apply line Win /Loss
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & rangeTemp)

                        End If
                    ElseIf DB_Trendline21 = "Details" Then
                        ' The two-key layout puts sparklines in column C and their data from D
                        ' onward.
                        If Not LastFilName = "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & rangeTemp).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & nLastRowtemp1).Select()
                            If DB_Trendline16 = "Lines" Then
                                'apply line chart
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "D1:" & rangeTemp)

                            ElseIf DB_Trendline16 = "Column" Then
                                'apply line column
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "D1:" & rangeTemp)

                            ElseIf DB_Trendline16 = "WinLoss" Then
                                'apply line Win /Loss
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "D1:" & rangeTemp)

                            End If
                        Else


                            ' Details mode without an outer column uses the same one-key layout as
                            ' Summary.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & rangeTemp).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & nLastRowtemp1).Select()
                            If DB_Trendline16 = "Lines" Then
                                'apply line chart
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & rangeTemp)

                            ElseIf DB_Trendline16 = "Column" Then
                                'apply line column
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & rangeTemp)

                            ElseIf DB_Trendline16 = "WinLoss" Then
                                'apply line Win /Loss
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & nLastRowtemp1).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & rangeTemp)

                            End If

                        End If

                    End If
                    ' Item(1) of the selection's groups is the group just added. When
                    ' DB_Trendline16 matched none of the three types, no group exists and this
                    ' line throws into the Catch. ThemeColor picks a workbook theme color slot,
                    ' and TintAndShade darkens below 0 and lightens above 0, on a scale from -1 to
                    ' 1.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.TintAndShade = -0.499984740745262
                    ' Show negative points as red.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.ThemeColor = 6
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.TintAndShade = 0
                    ' Show markers for high and low points as dark blue.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.TintAndShade = 0

                    ' Show first points as light blue.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.TintAndShade = 0.399975585192419

                    ' Show last points as light blue.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.ThemeColor = 5
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.TintAndShade = 0.399975585192419

                Catch ex As Exception

                End Try

            End If
            ' Remove Sparkline Borders
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            ' Every cell of the trend sheet is selected, and each border edge, including the
            ' diagonals and inside lines, is set to none. This strips borders that the xlPasteAll
            ' pastes carried over from the source.
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone

            ' Columns are fitted to the keys and numbers, and selecting A1 drops the whole-sheet
            ' selection.
            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(TrendSheet).Cells(1, 1).Select()

            ' Chart mode draws one line chart over the whole data block instead of sparklines. It
            ' works on the trend sheet, or on a copy of it when GlobalVariable1.TrendChartNewsheet
            ' is set.
            If DB_Trendline15 = "Chart" Then

                Dim LshName As String

                If GlobalVariable1.TrendChartNewsheet = True Then


                    Dim newSheetName As String = ""


                    ' Copying with After places the copy next to the trend sheet and makes the
                    ' copy active, which the rename relies on.
                    Globals.ThisAddIn.Application.Sheets(TrendSheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(TrendSheet))

                    Try
                        ' Renaming fails when the name is taken or not allowed. The fallback
                        ' appends the current clock second, for example "_Chart37", and a second
                        ' failure goes to the outer Catch.
                        newSheetName = TrendSheet & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = newSheetName
                    Catch ex As Exception
                        newSheetName = TrendSheet & "_Chart" & Now.Second

                        Globals.ThisAddIn.Application.ActiveSheet.Name = newSheetName
                    End Try


                    Globals.ThisAddIn.Application.Worksheets(newSheetName).Activate()

                End If

                ' The chart source is the whole used range of the active sheet, keys included. It
                ' is kept as an address string so it can be reselected and passed to
                ' SetSourceData.
                LshName = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                Globals.ThisAddIn.Application.ActiveSheet.Range(LshName).Select()

                ' AddChart.Select makes the new chart the ActiveChart that the next lines set up.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine

                ' Application.Range with an address resolves on the active sheet, which is the
                ' same sheet the chart sits on.
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Source:=Globals.ThisAddIn.Application.Range(LshName))

                ' ApplyLayout(1) applies Excel's first built-in chart layout.
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)

                ' When TrendChartPositionBelow is False, the chart fills seven columns by thirteen
                ' rows to the right of the data. For example, with 5 used columns it spans F1:L13.
                ' The source sheet's Cells only supply column letters; the range itself is built
                ' on the active sheet.
                If GlobalVariable1.TrendChartPositionBelow = False Then
                    Dim UsedColm As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim groupByRange As String = ""
                    Dim ValueRange As String = ""
                    groupByRange = Split(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, UsedColm + 1).Address, "$")(1)
                    ValueRange = Split(Globals.ThisAddIn.Application.Worksheets(ActiveCellSheet).Cells(1, UsedColm + 7).Address, "$")(1)
                    Dim prbrng As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(groupByRange & "1" & ":" & ValueRange & "13")
                    ' ChartObjects(1) is the chart just added, because neither the new trend sheet
                    ' nor its copy held a chart before.
                    With Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                        .Top = prbrng.Top
                        .Left = prbrng.Left
                        .Width = prbrng.Width
                        .Height = prbrng.Height
                    End With

                ElseIf GlobalVariable1.TrendChartPositionBelow = True Then
                    ' Below the data, the chart covers columns A to G for 14 rows, starting two
                    ' rows under the last used row. For example, with 10 used rows it spans
                    ' A12:G25 and leaves row 11 blank.
                    Dim UsedColm1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim prbrng As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & UsedColm1 + 2 & ":" & "G" & UsedColm1 + 15)

                    With Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                        .Top = prbrng.Top
                        .Left = prbrng.Left
                        .Width = prbrng.Width
                        .Height = prbrng.Height
                    End With
                End If
            End If

            ' EndPrb is called on both the success and failure paths, before Excel's settings are
            ' restored and the form closes.
            EndPrb()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' Closing the form ends the operation on success. The failure path also closes it,
            ' after reporting.
            Me.Close()
        Catch ex As Exception
            ' The formula restore has its own Try, so a second failure cannot stop Excel's screen
            ' and alert settings from being turned back on.
            Try
                If savedYRange IsNot Nothing Then savedYRange.Formula = savedYFormulas
            Catch ex2 As Exception
            End Try
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' The exception's message is shown in an information box only after the settings are
            ' restored, so the user sees an updating screen.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End Try
    End Sub
End Class
