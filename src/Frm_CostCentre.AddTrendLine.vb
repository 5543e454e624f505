' Builds a trend-line report sheet from the active Excel worksheet for the cost-centre form. The
' routine finds the date, category, value and signature columns by matching header text against
' settings held in GlobalVariable1. It then walks the data rows, grouping adjacent rows that share
' a category (and, in Details mode, a signature), and may filter each group by its percentage
' spread. Each emitted group is pasted as one horizontal row on a new sheet. That sheet then gets
' either sparklines or a line chart placed beside or below the data, and the form closes.
Imports PRISAREX_Tab.CustomTabControl
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Net.Http
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Data.SqlClient
Imports System.Timers
Imports System.Reflection

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads all of its settings from GlobalVariable1 and works on whichever sheet is active when
    ''' called, so that sheet must hold a header row in row 1 with data from row 2. Every exit from
    ''' the outer Try restores ScreenUpdating and DisplayAlerts.
    ''' </summary>
    Protected Sub AddTrendLine()

        Try

            ' Redraw and prompts stay off for the whole run, so the many sheet switches and pastes
            ' below are not shown and raise no dialogs. Both are switched back on at each exit
            ' path.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim val_start As String = ""
            Try
                ' If the value-column setting cannot be read, val_start stays empty, no value
                ' column is matched, and i_value stays 0.
                val_start = GlobalVariable1.DB_Trendline9(0).ToString
            Catch ex As Exception

            End Try

            Dim base_sheet As String
            base_sheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim lastrow As Integer
            Dim lastcol As Integer
            ' These counts equal the last used row and column only when the used range starts at
            ' A1. The loops below treat them that way.
            lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            lastcol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim i_datetime As Integer = 0
            Dim i_category As Integer = 0
            Dim i_value As Integer = 0
            Dim i_signature As Integer = 0
            ' Worksheets.Add takes (Before, After), so the new sheet is inserted right after the
            ' source sheet and becomes the active sheet.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveSheet)

            Dim temp = ""
            temp = GlobalVariable1.ListOfSheetNames("TL_" & base_sheet)
            Try
                ' A failed rename is ignored and the sheet keeps Excel's default name, which is
                ' why my_sheet is read back from the sheet itself on the next lines.
                Globals.ThisAddIn.Application.ActiveSheet.Name = temp
            Catch ex As Exception

            End Try


            Dim my_sheet As String
            my_sheet = Globals.ThisAddIn.Application.ActiveSheet.Name

            Dim datetime As String = ""
            Dim category As String = ""
            Dim value As String = ""
            Dim signature As String = ""
            ' Scans every header cell in row 1 once, matching it against each configured column
            ' name. A later duplicate header overwrites an earlier match. The column letter comes
            ' from the cell address, for example "$D$1" split on "$" gives "", "D", "1", so
            ' element 1 is "D".
            For i As Integer = 1 To lastcol ' datetime range
                If GlobalVariable1.DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Value Then                               'user input(coloumn name)
                    i_datetime = i
                    datetime = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Address, "$")(1)                          'get column name from  user input
                End If

                If GlobalVariable1.DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Value Then           'category column
                    i_category = i
                    category = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Address, "$")(1)
                End If
                If val_start <> "" Then
                    If val_start = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Value Then                               'value column
                        i_value = i
                        value = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Address, "$")(1)                          'get column name from  user input
                    End If
                End If
                Try
                    ' Any exception while comparing the signature header is swallowed, leaving
                    ' i_signature at 0 and signature empty.
                    If GlobalVariable1.DB_Trendline6 = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Value Then           'oncondition column 
                        i_signature = i
                        signature = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, i).Address, "$")(1)
                    End If
                Catch ex As Exception

                End Try

            Next
            ' Rng1 captures the source sheet's used range while that sheet is active.
            Globals.ThisAddIn.Application.Worksheets(base_sheet).Activate
            Dim Rng1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange

            Try
                ' Copying the value column and pasting it back onto itself as values replaces any
                ' formulas with their results before the values are read. If no value column was
                ' found, the range ":" fails and the step is skipped.
                Globals.ThisAddIn.Application.Worksheets(base_sheet).Columns(value & ":" & value).Select()       ' whole col is selected
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(base_sheet).Columns(value & ":" & value).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, transpose:=False)
            Catch ex As Exception

            End Try

            Dim Cadd = Rng1.Address(Missing.Value, Missing.Value, Excel.XlReferenceStyle.xlA1, Missing.Value, Missing.Value).ToString
            Cadd = Cadd.Replace("$", "")
            Dim PrevVal_st As String = ""
            ' data_row holds the source row numbers of the group being built, and data_col holds
            ' their values. Both are cleared after each group is emitted.
            Dim data_row As New List(Of Integer)
            Dim data_col As New List(Of Double)
            ' Temp_Count is the output row on my_sheet; each emitted group takes the next row
            ' starting at 1.
            Dim Temp_Count As Integer = 0
            Dim Temp_Per As Double = 0
            ' Summary groups rows by category alone, and Details groups by category and signature.
            ' Any other setting emits nothing, and the sheet then gets the "No Records available"
            ' message below.
            If GlobalVariable1.DB_Trendline21 = "Summary" Then

                ' Groups are runs of adjacent rows with equal category, so the data must already
                ' be ordered by category. Row lastrow + 1 is read as empty, so the final group
                ' always closes.
                For j = 2 To lastrow
                    Temp_Per = 0
                    PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_category).value
                    ' Example: rows 2 to 4 have categories A, A, B and values 10, 15, 20. Row 2
                    ' matches row 3, so 10 is added. Row 3 differs from row 4, so 15 is added and
                    ' the A group closes with a spread of (15 - 10) * 100 / 10 = 50.
                    If PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_category).value Then
                        data_row.Add(j)
                        data_col.Add(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_value).value)
                    Else
                        If PrevVal_st <> Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_category).value Then
                            data_row.Add(j)
                            data_col.Add(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_value).value)
                            ' Spread is the max-min range as a percentage of the minimum. A
                            ' one-row group gives 0. A zero minimum makes the Double division give
                            ' Infinity, or NaN when the maximum is also zero, and NaN fails every
                            ' > test.
                            Temp_Per = (data_col.Max() - data_col.Min()) * 100 / data_col.Min()

                            ' In Variance mode only groups whose spread exceeds DB_Trendline13 are
                            ' emitted, with a threshold of 0 letting every group through. In any
                            ' other mode the Else branch emits every group.
                            If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                If Temp_Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                    ' The group's rows are consecutive, so the span from the first
                                    ' to the last stored row number covers exactly the group's
                                    ' values in the value column.
                                    Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                    Temp_Count += 1
                                    ' Column A of each output row holds the category label.
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).value = PrevVal_st                                'go to row stmt
                                    ' With sparklines, column B is left free for the sparkline
                                    ' itself and the values start at C. With a chart, the values
                                    ' start right after the label, at B.
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()                                 'column for paste
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("B" & Temp_Count).Select()
                                    End If
                                    ' The fourth argument is Transpose = True, so the vertical run
                                    ' of values is pasted as one horizontal row.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                                    ' Clears the copy marquee so the next copy starts cleanly.
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_category).Value
                            Else

                                Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                Temp_Count += 1
                                Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).Value = PrevVal_st
                                If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()
                                ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("B" & Temp_Count).Select()
                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)

                                Globals.ThisAddIn.Application.CutCopyMode = False
                            End If

                            ' Resetting the lists and returning to the source sheet gets the next
                            ' group ready, because the cell reads above go through the source
                            ' sheet while the paste needed my_sheet active.
                            data_row.Clear()
                            data_col.Clear()
                            Globals.ThisAddIn.Application.Worksheets(base_sheet).Activate()
                        End If
                    End If
                Next
            ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then
                ' PrevVal_sig holds the signature of the current row and is written to column B of
                ' each output row in Details mode.
                Dim PrevVal_sig As String = ""
                For j = 2 To lastrow
                    If base_sheet <> "" Then
                        PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_category).Value
                        PrevVal_sig = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_signature).Value
                        ' Same category and same signature as the next row extends the group. The
                        ' same category with a different next signature closes it. A different
                        ' category closes it as well, in the Else branch further down.
                        If PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_category).Value Then          'checking adjacent
                            If PrevVal_sig = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_signature).Value Then
                                data_row.Add(j)
                                data_col.Add(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_value).value)
                            Else
                                If PrevVal_sig <> Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_signature).Value Then
                                    data_row.Add(j)
                                    data_col.Add(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_value).value)
                                    ' Same spread calculation as in Summary mode, applied to the
                                    ' category-and-signature group.
                                    Temp_Per = (data_col.Max() - data_col.Min()) * 100 / data_col.Min()

                                    If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                        If Temp_Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                            Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                            Temp_Count += 1
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).value = PrevVal_st                                'go to row stmt
                                            ' Details rows carry the signature in column B, so the
                                            ' pasted values move one column right: D for
                                            ' sparklines and C for chart.
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 2).value = PrevVal_sig
                                            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("D" & Temp_Count).Select()                                 'column for paste
                                            ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()
                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False
                                        End If

                                    Else

                                        Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                        Temp_Count += 1
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).Value = PrevVal_st
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 2).value = PrevVal_sig
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("D" & Temp_Count).Select()
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If
                                    data_row.Clear()
                                    data_col.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(base_sheet).Activate()
                                End If
                            End If
                        Else
                            ' Closes the group because the next row starts a new category.
                            ' PrevVal_sig still holds this row's signature, so the label pair
                            ' written out belongs to the closing group.
                            PrevVal_st = Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_category).Value
                            If PrevVal_st <> Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j + 1, i_category).Value Then
                                data_row.Add(j)
                                data_col.Add(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(j, i_value).value)
                                Temp_Per = (data_col.Max() - data_col.Min()) * 100 / data_col.Min()

                                If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                    If Temp_Per > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then
                                        Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                        Temp_Count += 1
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).value = PrevVal_st                                'go to row stmt
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 2).value = PrevVal_sig
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("D" & Temp_Count).Select()                                 'column for paste
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()
                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                    End If

                                Else

                                    Globals.ThisAddIn.Application.Worksheets(base_sheet).Range(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(0), i_value), Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(data_row(data_row.Count - 1), i_value)).copy()
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate()
                                    Temp_Count += 1
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 1).Value = PrevVal_st
                                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(Temp_Count, 2).value = PrevVal_sig
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("D" & Temp_Count).Select()
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(my_sheet).Range("C" & Temp_Count).Select()
                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                End If
                                data_row.Clear()
                                data_col.Clear()
                                Globals.ThisAddIn.Application.Worksheets(base_sheet).Activate()
                            End If
                        End If
                    End If
                Next
            End If

            ' All report rows are complete here, and my_sheet is made active so the checks and
            ' formatting below act on it.
            Globals.ThisAddIn.Application.Worksheets(my_sheet).Activate() ' back to my_sheet active

            'sparkline condition
            Try

                'get active
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    ' With no cells filled and no shapes, the report is empty and gets a single
                    ' message cell. Returning here restores the two application settings but skips
                    ' the EndPrb call and Me.Close that the other exits perform.
                    Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(1, 1).Value = ("No Records available")

                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception

            End Try


            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                ' The row count equals the number of emitted groups because output starts at A1.
                Dim DataLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count                             'total rows in active sheet
                Dim CellAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                Try
                    ' The used-range address looks like "$A$1:$F$5", so element 1 after splitting
                    ' on ":" is its bottom-right cell. After "$" is removed it becomes "F5", the
                    ' end of the sparkline source block.
                    CellAddress = Split(CellAddress, ":")(1)

                    CellAddress = CellAddress.Replace("$", "")

                    If GlobalVariable1.DB_Trendline21 = "Summary" Then
                        ' The second Select leaves the sparkline location column as the Selection,
                        ' which the styling block below reads through Selection.SparklineGroups.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & CellAddress).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & DataLastRow).Select()

                        If GlobalVariable1.DB_Trendline16 = "Lines" Then

                            ' Each cell in column B gets one sparkline drawn from its own row of
                            ' the source block, for example B1:B5 from C1:F5.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & CellAddress)                                                                                      'linegraph
                        ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & CellAddress)
                        ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                            ' xlSparkColumnStacked100 is Excel's win/loss sparkline type.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & CellAddress)
                        End If


                    ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then
                        ' When a value column was configured, the Details layout holds label,
                        ' signature, sparkline cell in C and values from D. Otherwise the
                        ' sparklines use column B with values from C, like Summary.
                        If val_start <> "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & CellAddress).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & DataLastRow).Select()
                            If GlobalVariable1.DB_Trendline16 = "Lines" Then

                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "D1:" & CellAddress)                                                                                      'linegraph
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "D1:" & CellAddress)
                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "D1:" & CellAddress)
                            End If
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & CellAddress).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & DataLastRow).Select()
                            If GlobalVariable1.DB_Trendline16 = "Lines" Then

                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkLine, "C1:" & CellAddress)                                                                                      'linegraph
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumn, "C1:" & CellAddress)
                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & DataLastRow).SparklineGroups.Add(Excel.XlSparkType.xlSparkColumnStacked100, "C1:" & CellAddress)
                            End If
                        End If

                    End If


                    '' changes for the AX-322 started 
                    'For Rows ''''By Default Markers And High/low Points Check Box Are SelectedValues Hardcoded For This Properties (Eg..SeriesColor.ThemeColor.TintAndShade)

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = 5
                    ' Fixed theme colours and tints are applied to the first sparkline group in
                    ' the selection. This sits inside the same Try as the creation, so if no group
                    ' was created these lines throw and are skipped together.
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
            ''Changes for the AX-322 Ended

            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            ' All cells of the report were selected just before, so every border type is removed
            ' across the sheet, including borders brought over by the paste-all steps.
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.Constants.xlNone
            ' Autofitting after the pastes sizes the label and value columns to their content.
            ' Selecting A1 drops the whole-sheet selection.
            Globals.ThisAddIn.Application.Worksheets(my_sheet).Columns.AutoFit()
            Globals.ThisAddIn.Application.Worksheets(my_sheet).Cells(1, 1).Select()

            ' In chart mode the values sit in the columns after the labels. The whole used range,
            ' labels included, is charted.
            If GlobalVariable1.DB_Trendline15 = "Chart" Then
                Dim ChartRange As String

                '''Code to create new sheet instead of activesheet
                If GlobalVariable1.TrendChartNewsheet = True Then

                    Dim newSheetName = ""
                    ' The copy is placed after my_sheet and becomes the active sheet, so the chart
                    ' is drawn on the copy and my_sheet stays without a chart.
                    Globals.ThisAddIn.Application.Sheets(my_sheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(my_sheet))
                    Try
                        newSheetName = my_sheet & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = newSheetName
                    Catch ex As Exception
                        ' If the first name is rejected, for example because it already exists or
                        ' is too long for Excel, the current second is appended. A second
                        ' rejection reaches the outer Catch.
                        newSheetName = my_sheet & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = newSheetName
                    End Try
                    Globals.ThisAddIn.Application.Worksheets(newSheetName).Activate()


                End If
                ChartRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(ChartRange).Select()
                ' AddChart uses the current selection as its initial data, and SetSourceData then
                ' fixes the source to the same used range explicitly. ApplyLayout(1) applies
                ' Excel's first built-in chart layout.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Excel.XlChartType.xlLine
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Globals.ThisAddIn.Application.Range(ChartRange))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)

                If GlobalVariable1.TrendChartPositionBelow = False Then
                    Dim ChartLastCol As Integer
                    Dim ArrStr As String = ""
                    Dim ArrFinal As String = ""
                    ' Because the report starts at column A, the used column count is also the
                    ' last used column. The chart spans the next seven columns and rows 1 to 13,
                    ' for example columns F to L when five columns are used.
                    ChartLastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count                                     ' next to data col place
                    ' Only the column letter is taken from the address, so reading it from the
                    ' source sheet gives the same letter as on the chart sheet.
                    ArrStr = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, ChartLastCol + 1).Address, "$")(1)       'index no. of col from last none empty
                    ArrFinal = Split(Globals.ThisAddIn.Application.Worksheets(base_sheet).Cells(1, ChartLastCol + 7).Address, "$")(1)     'return col_name from last index col
                    Dim Rng_top As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(ArrStr & "1:" & ArrFinal & "13")   'range for the selected place
                    ' The active chart's Parent is its ChartObject, the container that holds
                    ' position and size, so it is resized to cover Rng_top exactly.
                    Dim Chartcont2 As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent                 'chart scale
                    With Chartcont2                                                                                                 'with itherwise message crashing
                        .Top = Rng_top(1).Top
                        .Left = Rng_top(1).Left
                        .Width = Rng_top.Width
                        .Height = Rng_top.Height
                    End With

                ElseIf GlobalVariable1.TrendChartPositionBelow = True Then
                    Dim ChartLastRow As Integer
                    ChartLastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' Leaves one blank row under the data and spans fourteen rows across columns A
                    ' to G, for example A12:G25 when the report has ten rows.
                    Dim Rng_Bottom As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & ChartLastRow + 2 & ":" & "G" & ChartLastRow + 15)
                    Dim Chartcont1 As Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent
                    With Chartcont1
                        .Top = Rng_Bottom(1).Top
                        .Left = Rng_Bottom(1).Left
                        .Width = Rng_Bottom.Width
                        .Height = Rng_Bottom.Height
                    End With

                End If

            End If
            ' The normal path and the outer Catch both end the same way: EndPrb, restore the
            ' application settings, then close this form.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        Catch ex As Exception
            ' Any unhandled error jumps here. Sheets, rows and charts already created stay in the
            ' workbook.
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Me.Close()
        End Try
    End Sub

End Class
