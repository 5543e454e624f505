' Builds a trend sheet from the active Excel worksheet. It finds source columns by matching the
' header cells in row 1 against configured header strings, then groups adjacent rows whose key
' column or columns repeat. Each group's numbers are copied across one row of a new sheet. Summary
' mode groups on one key column, Details mode on one or two, and an optional percentage-spread
' filter can drop flat groups. The output then gets either one sparkline per row or a line chart
' placed to the right of or below the data, optionally on a copy of the sheet. Only neighbouring
' rows are compared, so equal keys that are not adjacent end up in separate groups.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Data.SqlClient
Imports System.Data.DataTableExtensions
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl
Imports WINCER_PF
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads its settings from form-level fields (DB_Trendline5, 7, 9, 12, 13, 15, 16, 21,
    ''' TrendChartNewsheet, TrendChartPositionBelow) and works on whichever sheet is active when it
    ''' is called. All row and column numbers are 1-based Excel indexes, with headers in row 1 and
    ''' data from row 2.
    ''' </summary>
    Protected Sub AddTrendLine()
        Try
            ' Turning off screen updating and alerts keeps the many Activate, Select and paste
            ' steps from redrawing the window or raising prompts. The early return, the normal end
            ' and the error handler all turn both back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim ColumnHeader1 As String = ""
            ' If the first element of DB_Trendline9 cannot be read, the empty string stays. That
            ' skips the third header search and selects the single-key path in Details mode.
            Try
                ColumnHeader1 = DB_Trendline9(0).ToString
            Catch ex As Exception
            End Try

            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Both counts come from UsedRange and are then used as the last row and column index.
            ' That matches only when the used range starts at A1, with row 1 as the header row.
            Dim TransactionRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim TransactionColumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' These stay 0 when their header is not found. A zero column index makes later Cells
            ' calls fail, and the outer handler reports the error.
            Dim HyperlinkColumn As Integer = 0
            Dim RecToVouchColumno As Integer = 0
            Dim CompMgtRespColumno As Integer = 0
            Dim SummaryRow As Integer = 0

            ' Adding with the active sheet as the After argument inserts the output sheet right
            ' after the source and makes it active, so the rename below applies to it.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveSheet)
            Dim TrendAnalysisSheetName As String = ""

            ' ListOfSheetNames receives the proposed name built from the prefix TL_ and the source
            ' sheet name, and its result is used as the new sheet name.
            TrendAnalysisSheetName = ListOfSheetNames("TL_" & ActiveSheetName)
            ' If Excel refuses the name, the sheet keeps its default name. Reading the name back
            ' on the next step lets later lookups work in either case.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TrendAnalysisSheetName
            Catch ex As Exception
            End Try

            Dim TrendAnalysisSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim TrendAnalysisOn As String = ""
            Dim TrendMantIOn As String = ""
            Dim ColOfAnalysisOn As String = ""
            Dim ColOfMantIOn As String = ""

            ' Scans the header row once and keeps the column index and letter for each configured
            ' header. When a header appears in more than one column, the rightmost match wins
            ' because later columns overwrite earlier ones.
            For J As Integer = 1 To TransactionColumns
                If DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Value() Then
                    HyperlinkColumn = J
                    ' SummaryRow gets the same column index as HyperlinkColumn and is used as the
                    ' key column in Summary mode.
                    SummaryRow = J
                    ' Address returns text such as $C$1. Splitting on $ gives an empty string, C
                    ' and 1, so element 1 is the column letter C.
                    TrendAnalysisOn = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Address, "$")(1)
                End If
                ' The column under DB_Trendline7 holds the numbers that are grouped, measured and
                ' copied into the output.
                If DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Value() Then
                    RecToVouchColumno = J
                    TrendMantIOn = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Address, "$")(1)
                End If
                ' The optional first key column for two-key Details grouping, searched only when a
                ' header name was read from DB_Trendline9.
                If ColumnHeader1 <> "" Then
                    If ColumnHeader1 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Value() Then
                        CompMgtRespColumno = J
                        ColOfAnalysisOn = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, J).Address, "$")(1)
                    End If
                End If

                Try



                Catch ex As Exception
                End Try


            Next J
            ' Worksheets.Add left the new sheet active. The source sheet must be active again
            ' because the Select calls below work only on the active sheet.
            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
            Dim LastCell As Microsoft.Office.Interop.Excel.Range
            LastCell = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            Try
                ' Copying the value column and pasting it onto itself as values replaces any
                ' formulas with their results. The later transposed paste then carries plain
                ' numbers instead of formulas whose references would shift. If the header was not
                ' found, the column letter is empty and the error is swallowed here.
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Columns(TrendMantIOn & ":" & TrendMantIOn).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Columns(TrendMantIOn & ":" & TrendMantIOn).Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception
            End Try

            Dim LastCellName As String = LastCell.Address(, , XlReferenceStyle.xlA1).ToString()
            LastCellName = LastCellName.Replace("$", "")
            Dim SummaryColumnRowVal As String = ""
            ' CompareColumnValue collects the row numbers of the current run and
            ' VarianceColumnValue the matching values. Both are cleared whenever a run is written
            ' out.
            Dim CompareColumnValue As New List(Of Integer)
            Dim VarianceColumnValue As New List(Of Double)
            ' CountVal is the last output row written. It is incremented before each write, so the
            ' first run lands in row 1.
            Dim CountVal As Integer = 0
            Dim Variance As Double = 0
            ' Summary mode groups rows on the single key column found for DB_Trendline5.
            If DB_Trendline21 = "Summary" Then
                ' Each row is compared with the one below it, and a run of equal keys grows until
                ' the key changes. For the last data row, the row below lies outside the used
                ' range and is blank, so a non-blank key there closes the final run.
                For I As Integer = 2 To TransactionRows
                    Variance = 0
                    SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(I, SummaryRow).Value()
                    If SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(I + 1, SummaryRow).Value() Then
                        CompareColumnValue.Add(I)
                        ' The cell value is converted to Double when added. A blank converts to 0,
                        ' and text that is not a number raises a conversion error that ends in the
                        ' outer handler.
                        VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(I, RecToVouchColumno).Value())
                    Else
                        ' Reached when the next row has a different key, so the current row is the
                        ' last of its run and the run is measured and written.
                        If SummaryColumnRowVal <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(I + 1, SummaryRow).Value() Then
                            CompareColumnValue.Add(I)
                            VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(I, RecToVouchColumno).Value())
                            ' Percentage spread of the run relative to its smallest value.
                            ' Example: values 80, 100, 120 give (120 - 80) * 100 / 80 = 50, and a
                            ' one-row run gives 0. With Double arithmetic, a minimum of 0 gives
                            ' Infinity when the maximum is above 0 and NaN when both are 0; NaN
                            ' fails the greater-than test.
                            Variance = ((VarianceColumnValue.Max - VarianceColumnValue.Min) * 100) / VarianceColumnValue.Min
                            ' In Variance mode, only runs whose spread exceeds the threshold in
                            ' DB_Trendline13 are written, and a threshold of 0 writes every run.
                            ' Example: with threshold 40, the run above (50) is written and a run
                            ' of 100, 110 (spread 10) is dropped.
                            If DB_Trendline12 = "Variance" Then
                                If Variance > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                    ' The run's rows are consecutive, so the range from its first
                                    ' to its last row number in the value column covers exactly
                                    ' the run.
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                         Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                    ' The output sheet must be active before one of its cells can
                                    ' be selected as the paste target.
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                    CountVal = CountVal + 1
                                    ' Column A of the output row receives the run's key.
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                    ' With sparklines, column B is left free for the sparkline and
                                    ' the values start in C. With a chart, the values start in B,
                                    ' right after the key.
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("B" & CountVal).Select
                                    End If
                                    ' Transpose turns the vertical run into a horizontal row, so
                                    ' each output row holds one run's values from left to right. A
                                    ' run of 5 rows pasted at C3 fills C3:G3.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                    Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                    False, Transpose:=True)
                                    ' Ends copy mode so that no pending copy is left when the
                                    ' sheet changes and the next Copy starts fresh.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                            Else
                                ' Outside Variance mode, every run is written without a spread
                                ' test, in the same layout.
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                         Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                CountVal = CountVal + 1
                                Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                If DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                ElseIf DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("B" & CountVal).Select
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If
                            ' Both lists are emptied so the next run starts with its own first
                            ' row, and the source sheet is reactivated for the next Copy.
                            VarianceColumnValue.Clear()
                            CompareColumnValue.Clear()
                            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                        End If
                    End If
                Next
            ElseIf DB_Trendline21 = "Details" Then
                ' Details mode groups on two keys when the optional header from DB_Trendline9 was
                ' found: first its column, then the DB_Trendline5 column. Otherwise it groups on
                ' the DB_Trendline5 column alone. Rec2VouchDetails holds the second key of the
                ' current row.
                Dim Rec2VouchDetails As String = ""
                For K As Integer = 2 To TransactionRows
                    If ColumnHeader1 <> "" Then
                        SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, CompMgtRespColumno).Value()
                        Rec2VouchDetails = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, HyperlinkColumn).Value()
                        ' A two-key run continues only while both keys match the row below, and a
                        ' change in either key closes it.
                        If SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, CompMgtRespColumno).Value() Then
                            If Rec2VouchDetails = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, HyperlinkColumn).Value() Then
                                CompareColumnValue.Add(K)
                                VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, RecToVouchColumno).Value())
                            Else
                                ' First key unchanged but second key changed, so the current row
                                ' ends its run.
                                If Rec2VouchDetails <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, HyperlinkColumn).Value() Then
                                    CompareColumnValue.Add(K)
                                    VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, RecToVouchColumno).Value())
                                    Variance = ((VarianceColumnValue.Max - VarianceColumnValue.Min) * 100) / VarianceColumnValue.Min
                                    If DB_Trendline12 = "Variance" Then
                                        ' Same threshold rule as in Summary mode: the spread must
                                        ' exceed DB_Trendline13, or the threshold must be 0.
                                        If Variance > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                                 Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                            CountVal = CountVal + 1
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                            ' Two-key output puts the first key in A and the
                                            ' second in B. Sparklines therefore go in C with
                                            ' values from D, and chart values start in C.
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 2).Value() = Rec2VouchDetails
                                            If DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("D" & CountVal).Select
                                            ElseIf DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                            Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                            False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False

                                        End If
                                    Else
                                        ' Unfiltered write with the same two-key layout as the
                                        ' filtered one above.
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                         Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                        CountVal = CountVal + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 2).Value() = Rec2VouchDetails
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("D" & CountVal).Select
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                        Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                        False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    ' Reset for the next run and return to the source sheet, as in
                                    ' Summary mode.
                                    VarianceColumnValue.Clear()
                                    CompareColumnValue.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                                End If
                            End If
                        Else
                            ' The first key changed, so the run ends whatever the second key does;
                            ' a new first key always starts a new group.
                            If SummaryColumnRowVal <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, CompMgtRespColumno).Value() Then
                                CompareColumnValue.Add(K)
                                VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, RecToVouchColumno).Value())
                                Variance = ((VarianceColumnValue.Max - VarianceColumnValue.Min) * 100) / VarianceColumnValue.Min
                                If DB_Trendline12 = "Variance" Then
                                    If Variance > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                             Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                        CountVal = CountVal + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 2).Value() = Rec2VouchDetails
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("D" & CountVal).Select
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                        Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                        False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False

                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                     Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                    CountVal = CountVal + 1
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 2).Value() = Rec2VouchDetails
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("D" & CountVal).Select
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                    Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                    False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                VarianceColumnValue.Clear()
                                CompareColumnValue.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                            End If
                        End If
                    Else
                        ' Without the optional header, grouping and layout match Summary mode,
                        ' using the DB_Trendline5 column as the only key.
                        SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, HyperlinkColumn).Value()
                        If SummaryColumnRowVal = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, HyperlinkColumn).Value() Then
                            CompareColumnValue.Add(K)
                            VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, RecToVouchColumno).Value())
                        Else
                            If SummaryColumnRowVal <> Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K + 1, HyperlinkColumn).Value() Then
                                CompareColumnValue.Add(K)
                                VarianceColumnValue.Add(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(K, RecToVouchColumno).Value())
                                Variance = ((VarianceColumnValue.Max - VarianceColumnValue.Min) * 100) / VarianceColumnValue.Min
                                If DB_Trendline12 = "Variance" Then
                                    If Variance > CDbl(DB_Trendline13) Or CDbl(DB_Trendline13) = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                             Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                        CountVal = CountVal + 1
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                        If DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                        ElseIf DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("B" & CountVal).Select
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                        Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                        False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False

                                    End If
                                Else
                                    Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Range(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(0), RecToVouchColumno),
                                                                                     Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(CompareColumnValue(CompareColumnValue.Count - 1), RecToVouchColumno)).Copy()
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate
                                    CountVal = CountVal + 1
                                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(CountVal, 1).Value() = SummaryColumnRowVal
                                    If DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("C" & CountVal).Select
                                    ElseIf DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Range("B" & CountVal).Select
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=
                                    Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=
                                    False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                VarianceColumnValue.Clear()
                                CompareColumnValue.Clear()
                                Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Activate()
                            End If
                        End If
                    End If
                Next
            End If

            ' The emptiness check and formatting below act on the active sheet, so the output
            ' sheet is activated first.
            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Activate()
            Try
                ' When no run was written, the sheet is empty and has no shapes. It gets a
                ' placeholder message, screen updating and alerts are restored, and the method
                ' returns early without calling EndPrb or closing the form.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            If DB_Trendline15 = "Sparklines" Then
                ' Output starts at A1, so the used row count is also the last output row.
                Dim TrendAnalysisRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim TrendAnalysisRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try

                    ' UsedRange.Address looks like $A$1:$F$12. The part after the colon with
                    ' dollar signs removed, F12, is the bottom-right corner of the source range. A
                    ' one-cell used range has no colon, so the index fails and the handler skips
                    ' the sparkline step.
                    TrendAnalysisRange = Split(TrendAnalysisRange, ":")(1)
                    TrendAnalysisRange = TrendAnalysisRange.Replace("$", "")

                    If DB_Trendline21 = "Summary" Then
                        ' The second Select leaves the sparkline location column as the Selection.
                        ' The styling lines after the Add calls read it through
                        ' Selection.SparklineGroups.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & TrendAnalysisRange).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TrendAnalysisRows).Select
                        If DB_Trendline16 = "Lines" Then
                            ' One sparkline per row. Example: with 12 output rows and corner F12,
                            ' location B1:B12 draws from C1:F12, and each cell in B plots its own
                            ' row's values.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                            Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & TrendAnalysisRange)
                        ElseIf DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                            Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & TrendAnalysisRange)
                        ElseIf DB_Trendline16 = "WinLoss" Then
                            ' WinLoss maps to the column-stacked-100 spark type, which Excel draws
                            ' as win/loss bars.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                            Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & TrendAnalysisRange)
                        End If
                    ElseIf DB_Trendline21 = "Details" Then
                        ' The two-key layout shifts everything one column right: sparklines in C,
                        ' values from D onward.
                        If ColumnHeader1 <> "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & TrendAnalysisRange).Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & TrendAnalysisRows).Select
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:" & "$C$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="D1:" & TrendAnalysisRange)
                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:" & "$C$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="D1:" & TrendAnalysisRange)
                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:" & "$C$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & TrendAnalysisRange)
                            End If
                        Else
                            ' The single-key Details layout matches Summary: sparklines in B,
                            ' values from C onward.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & TrendAnalysisRange).Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & TrendAnalysisRows).Select
                            If DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & TrendAnalysisRange)
                            ElseIf DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & TrendAnalysisRange)
                            ElseIf DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:" & "$B$" & TrendAnalysisRows).SparklineGroups.Add(Type:=
                                Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & TrendAnalysisRange)
                            End If
                        End If
                    End If

                    ' Styles the first sparkline group under the selection with theme accent
                    ' colors. Negative TintAndShade values give a darker shade and positive ones a
                    ' lighter shade. If DB_Trendline16 matched no type, no group was added, and
                    ' this access fails into the handler, leaving the sparklines unstyled.
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent2
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Negative.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Markers.Color.TintAndShade = -0.499984740745262
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Highpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lowpoint.Color.TintAndShade = 0
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Firstpoint.Color.TintAndShade = 0.399975585192419
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).Points.Lastpoint.Color.TintAndShade = 0.399975585192419

                Catch ex As Exception
                End Try

            End If

            ' Selecting every cell and clearing all eight border kinds removes any borders carried
            ' over by the xlPasteAll pastes.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            ' Column widths are fitted to the pasted keys and values. Then A1 is selected so the
            ' view returns to the top of the sheet.
            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(TrendAnalysisSheet).Cells(1, 1).Select()

            ' Chart mode builds one line chart from the whole output table.
            If DB_Trendline15 = "Chart" Then
                Dim NewChartname As String

                ' With TrendChartNewsheet set, the chart goes on a copy of the output sheet. Copy
                ' with After places the copy next to the original and makes it active, so the
                ' rename applies to the copy.
                If TrendChartNewsheet = True Then
                    Dim NewDaltaliaSheetName As String = ""
                    Globals.ThisAddIn.Application.Sheets(TrendAnalysisSheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(TrendAnalysisSheet))
                    Try

                        ' If the _Chart name is already taken, the rename throws and the current
                        ' second of the clock is appended to get a different name.
                        NewDaltaliaSheetName = TrendAnalysisSheet & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewDaltaliaSheetName
                    Catch ex As Exception
                        NewDaltaliaSheetName = TrendAnalysisSheet & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = NewDaltaliaSheetName
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(NewDaltaliaSheetName).Activate()
                End If
                ' The used range address of whichever sheet is active, the output sheet or its
                ' copy, is both selected and passed as the chart source.
                NewChartname = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(NewChartname).Select()
                ' Selecting the new chart shape makes it the ActiveChart that the next lines
                ' configure.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = XlChartType.xlLine
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Globals.ThisAddIn.Application.Range(NewChartname))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)
                ' When TrendChartPositionBelow is False, the chart is sized to a block seven
                ' columns wide and thirteen rows tall, just right of the data.
                If TrendChartPositionBelow = False Then
                    Dim NewLastColNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim ColName As String = ""
                    Dim ColName2 As String = ""

                    ' The column letters come from a cell address, so looking them up on the
                    ' source sheet gives the same letters as on the output sheet. Example: with 5
                    ' used columns (A to E), the block runs from F to L and the chart covers
                    ' F1:L13.
                    ColName = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, NewLastColNumber + 1).Address(), "$")(1)
                    ColName2 = Split(Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Cells(1, NewLastColNumber + 7).Address(), "$")(1)

                    Dim ChartRange As Range = Globals.ThisAddIn.Application.ActiveSheet.Range(ColName & "1:" & ColName2 & "13")
                    ' ChartObjects(1) is the chart just added, because the sheet was created in
                    ' this method and had no chart before.
                    Dim MyChart As ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                    ' Matching the chart's top, left, width and height to the range makes it fill
                    ' that block exactly.
                    With MyChart
                        .Top = ChartRange(1).Top
                        .Left = ChartRange(1).Left
                        .Width = ChartRange.Width
                        .Height = ChartRange.Height
                    End With
                Else
                    If TrendChartPositionBelow = True Then
                        ' Below the data, the chart fills columns A to G, starting after one blank
                        ' row and spanning fourteen rows. Example: 10 output rows give A12:G25.
                        Dim NewRowNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Dim ChartRange As Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & NewRowNumber + 2 & ":" & "G" & NewRowNumber + 15)
                        Dim MyChart As ChartObject = Globals.ThisAddIn.Application.ActiveSheet.ChartObjects(1)
                        With MyChart
                            .Top = ChartRange(1).Top
                            .Left = ChartRange(1).Left
                            .Width = ChartRange.Width
                            .Height = ChartRange.Height
                        End With
                    End If
                End If
            End If

            ' Normal end: EndPrb is called, screen updating and alerts come back on, and the form
            ' closes.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception

            ' Any error not caught earlier, such as a missing header column or text in the value
            ' column, lands here. The same cleanup runs and the message is shown before the form
            ' closes.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End Try
    End Sub

 End Class
