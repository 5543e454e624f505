' Builds a trend sheet in the Excel add-in from the active worksheet. It finds a grouping column,
' an amount column and an optional date column by matching row-1 header text against settings in
' GlobalVariable1, then walks the data rows and groups consecutive rows whose keys are equal. Each
' group's amounts are copied, transposed, into one row of a new sheet, optionally only when the
' group's spread exceeds a threshold. The new sheet then gets either sparklines in a reserved
' column or a line chart placed beside or below the data. Nearly every step acts on the active
' sheet or the selection, so the order of Activate and Select calls carries meaning.
Imports WINCER_PF
Imports System.Runtime
Imports System.Security
Imports System.Security.Permissions
Imports System.Windows.Forms.VisualStyles
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.Office.Tools
Imports System.Net.Mail
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Expects the active sheet to hold headers in row 1 and data from row 2 down. Rows of one
    ''' group must sit next to each other, because only adjacent rows are compared. Every exit path
    ''' restores ScreenUpdating and DisplayAlerts.
    ''' </summary>
    Protected Sub AddTrendLine()
        '============================================


        Try

            ' Both settings are switched back on in the normal ending, in the "No Records
            ' available" early exit and in the outer Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False


            Dim FromDateRange As String = ""
            ' If DB_Trendline9 cannot supply a first element, the error is swallowed and
            ' FromDateRange stays empty. That skips the date-column search and makes Details mode
            ' group by the header column alone.
            Try
                FromDateRange = DB_Trendline9(0).ToString
            Catch ex As Exception

            End Try


            ' The source sheet is captured by name before a new sheet takes focus. Row and column
            ' counts come from UsedRange, so they equal the last row and column numbers only when
            ' the used range starts at A1.
            Dim current_sheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim lastHeader As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


            Dim HeaderColumn As Integer = 0
            Dim VoucherColumn As Integer = 0
            Dim datecolumn As Integer = 0
            Dim inventoryColumn As Integer = 0


            ' Worksheets.Add activates the new sheet, so ActiveSheet from here on refers to it
            ' until the source is activated again.
            Globals.ThisAddIn.Application.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveSheet)
            Dim SheetName As String = ""
            SheetName = ListOfSheetNames("TL_" & current_sheet)
            ' If the rename is rejected, the sheet keeps Excel's default name. target_Ledg_sheet
            ' below reads back whichever name actually stuck.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Catch ex As Exception

            End Try


            Dim target_Ledg_sheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name


            Dim HeaderLetter As String = ""
            Dim VoucherLetter As String = ""
            Dim dateletter As String = ""
            Dim inventoryletter As String = ""


            ' Each header cell is tested against all three settings. The loop never exits early,
            ' so if a header text occurs twice, the later column wins. A setting with no match
            ' leaves its column at 0 and its letter empty.
            For i As Integer = 1 To lastHeader Step 1

                If GlobalVariable1.DB_Trendline5 = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Value Then

                    HeaderColumn = i
                    inventoryColumn = i
                    ' Address returns text such as "$D$1"; splitting on "$" gives "", "D", "1", so
                    ' index 1 is the column letter. HeaderColumn and inventoryColumn are always
                    ' set together to the same column.
                    HeaderLetter = Split(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Address, "$")(1)

                End If
                If GlobalVariable1.DB_Trendline7 = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Value Then

                    VoucherColumn = i
                    VoucherLetter = Split(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Address, "$")(1)

                End If

                If FromDateRange <> "" Then
                    If FromDateRange = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Value Then

                        datecolumn = i
                        dateletter = Split(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, i).Address, "$")(1)

                    End If

                End If
                Try

                Catch ex As Exception

                End Try




            Next


            ' The source must be active again because Select only works on the active sheet.
            Globals.ThisAddIn.Application.Worksheets(current_sheet).Activate()

            Dim dat As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
            Try
                ' Pasting the amount column onto itself as values replaces formulas with their
                ' results. Later copies then carry plain numbers rather than formulas whose
                ' relative references would shift in the new sheet. If no amount header matched,
                ' the range ":" is invalid and the error is swallowed.
                Globals.ThisAddIn.Application.Worksheets(current_sheet).Columns(VoucherLetter & ":" & VoucherLetter).Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Worksheets(current_sheet).Columns(VoucherLetter & ":" & VoucherLetter).Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Catch ex As Exception

            End Try



            Dim _data As String = ""
            _data = dat.Address.ToString
            _data = _data.Replace("$", "")

            ' SecondaryCategory holds the current row's group key. ListOfrow and ListOfrowAmount
            ' collect, in parallel, the row numbers and amounts of the group still open.
            Dim SecondaryCategory As String = ""
            Dim ListOfrow As New List(Of Integer)
            Dim ListOfrowAmount As New List(Of Double)


            ' trendcounter is the last row written on the target sheet, so each emitted group
            ' lands one row lower.
            Dim trendcounter As Integer = 0
            Dim Trendline As Double = 0.0


            ' Any value other than "Summary" or "Details" writes no rows and ends in the "No
            ' Records available" path.
            If GlobalVariable1.DB_Trendline21 = "Summary" Then


                ' Row i + 1 is read on every pass. At the last row it is the blank row below the
                ' data, which normally differs from the key and so closes the final group.
                For i As Integer = 2 To lastRow Step 1

                    Trendline = 0.0

                    SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, inventoryColumn).Value

                    ' Only adjacent rows are compared, so keys A, A, B, A give three separate
                    ' groups and three output rows, not two.
                    If SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, inventoryColumn).Value Then

                        ListOfrow.Add(i)
                        ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)


                    Else

                        ' Closing a group adds its last row, measures the spread, writes the group
                        ' out if it qualifies, and then resets the lists.
                        If SecondaryCategory <> Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, inventoryColumn).Value Then


                            ListOfrow.Add(i)
                            ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)

                            ' Spread is (max − min) as a percent of min. For amounts 200, 260, 230
                            ' it is (260 − 200) * 100 / 200 = 30, and a one-row group gives 0. A
                            ' min of 0 makes the Double division infinite, or NaN when max is also
                            ' 0. A cell that cannot convert to Double fails at the Add above and
                            ' ends the run through the outer Catch.
                            Trendline = (ListOfrowAmount.Max - ListOfrowAmount.Min) * 100 / ListOfrowAmount.Min


                            ' Under "Variance", a group is kept when its spread exceeds
                            ' DB_Trendline13, or whenever the threshold is 0, which turns the
                            ' filter off. With a threshold of 25, a spread of 30 is kept and 20 is
                            ' dropped. Any other DB_Trendline12 value keeps every group.
                            If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                If Trendline > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then

                                    ' Group rows are consecutive, so the span from the first to
                                    ' the last recorded row covers exactly the group's amount
                                    ' cells.
                                    Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                    ' The target must be active for the paste cell to be selected.
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                    trendcounter = trendcounter + 1
                                    ' Column A gets the key. In Sparklines mode, column B is left
                                    ' free for the sparkline and the amounts start at C. In Chart
                                    ' mode the amounts start at B.
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("B" & trendcounter).Select

                                    End If
                                    ' Transpose turns the vertical run of amounts into one
                                    ' horizontal row at row trendcounter. Groups of different
                                    ' sizes therefore give rows of different widths.
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    ' Clearing CutCopyMode drops the copy marquee before the next
                                    ' group is copied.
                                    Globals.ThisAddIn.Application.CutCopyMode = False


                                End If

                            Else

                                ' Without the variance filter, every closed group is written in
                                ' the same way.
                                Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                trendcounter = trendcounter + 1
                                Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select
                                ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("B" & trendcounter).Select

                                End If
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                Globals.ThisAddIn.Application.CutCopyMode = False


                            End If

                            ' The lists are emptied so the next group starts fresh, and the source
                            ' sheet is brought back to the front.
                            ListOfrowAmount.Clear()
                            ListOfrow.Clear()
                            Globals.ThisAddIn.Application.Worksheets(current_sheet).Activate()

                        End If

                    End If

                Next

            ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then


                Dim PrevoiusVoucher As String = ""

                For i As Integer = 2 To lastRow Step 1

                    ' With a date column, the group key is the pair (date, header value): column A
                    ' receives the date and column B the header value.
                    If FromDateRange <> "" Then

                        ' Here SecondaryCategory holds the date, not the category.
                        SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, datecolumn).Value
                        PrevoiusVoucher = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, HeaderColumn).Value

                        ' A group continues only while both the date and the header value match
                        ' the next row. Rows (d1,X), (d1,X), (d1,Y), (d2,Y) form the groups {1,2},
                        ' {3} and {4}.
                        If SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, datecolumn).Value Then

                            If PrevoiusVoucher = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, HeaderColumn).Value Then

                                ListOfrow.Add(i)
                                ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)


                            Else
                                If PrevoiusVoucher <> Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, HeaderColumn).Value Then

                                    ListOfrow.Add(i)
                                    ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)

                                    Trendline = (ListOfrowAmount.Max - ListOfrowAmount.Min) * 100 / ListOfrowAmount.Min


                                    If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                        If Trendline > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then

                                            Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                            trendcounter = trendcounter + 1
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                            ' With two key columns the data moves one column
                                            ' right. Sparklines go in C with amounts from D; in
                                            ' Chart mode the amounts start at C.
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 2).Value = PrevoiusVoucher

                                            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                                Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("D" & trendcounter).Select
                                            ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                                Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select

                                            End If
                                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                            Globals.ThisAddIn.Application.CutCopyMode = False


                                        End If

                                    Else


                                        Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                        trendcounter = trendcounter + 1
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 2).Value = PrevoiusVoucher
                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("D" & trendcounter).Select
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select

                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False

                                    End If

                                    ListOfrowAmount.Clear()
                                    ListOfrow.Clear()
                                    Globals.ThisAddIn.Application.Worksheets(current_sheet).Activate()
                                End If
                            End If
                        Else
                            ' A change of date closes the group whatever the header value does.
                            If SecondaryCategory <> Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, datecolumn).Value Then

                                ListOfrow.Add(i)
                                ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)

                                Trendline = (ListOfrowAmount.Max - ListOfrowAmount.Min) * 100 / ListOfrowAmount.Min


                                If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                    If Trendline > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then

                                        Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                        trendcounter = trendcounter + 1
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 2).Value = PrevoiusVoucher

                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("D" & trendcounter).Select
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select

                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False


                                    End If

                                Else

                                    Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                    trendcounter = trendcounter + 1
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 2).Value = PrevoiusVoucher
                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("D" & trendcounter).Select
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select

                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False


                                End If

                                ListOfrowAmount.Clear()
                                ListOfrow.Clear()
                                Globals.ThisAddIn.Application.Worksheets(current_sheet).Activate()

                            End If

                        End If

                    Else

                        ' Without a date column, grouping uses HeaderColumn, which is the same
                        ' column Summary mode uses. The output layout therefore matches Summary.
                        SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, HeaderColumn).Value

                        If SecondaryCategory = Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, HeaderColumn).Value Then

                            ListOfrow.Add(i)
                            ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)


                        Else

                            If SecondaryCategory <> Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i + 1, HeaderColumn).Value Then


                                ListOfrow.Add(i)
                                ListOfrowAmount.Add(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(i, VoucherColumn).Value)

                                Trendline = (ListOfrowAmount.Max - ListOfrowAmount.Min) * 100 / ListOfrowAmount.Min


                                If GlobalVariable1.DB_Trendline12 = "Variance" Then

                                    If Trendline > GlobalVariable1.DB_Trendline13 Or GlobalVariable1.DB_Trendline13 = 0 Then


                                        Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                        trendcounter = trendcounter + 1
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory

                                        If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select
                                        ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("B" & trendcounter).Select

                                        End If
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                        Globals.ThisAddIn.Application.CutCopyMode = False


                                    End If

                                Else

                                    Globals.ThisAddIn.Application.Worksheets(current_sheet).Range(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(0), VoucherColumn), Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(ListOfrow(ListOfrow.Count - 1), VoucherColumn)).Copy()

                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()
                                    trendcounter = trendcounter + 1
                                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(trendcounter, 1).Value = SecondaryCategory

                                    If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("C" & trendcounter).Select
                                    ElseIf GlobalVariable1.DB_Trendline15 = "Chart" Then
                                        Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Range("B" & trendcounter).Select

                                    End If
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                                    Globals.ThisAddIn.Application.CutCopyMode = False


                                End If
                                ListOfrowAmount.Clear()
                                ListOfrow.Clear()

                                Globals.ThisAddIn.Application.Worksheets(current_sheet).Activate()
                            End If

                        End If

                    End If

                Next


            End If

            ' The target becomes active so ActiveSheet in the checks below refers to it.
            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Activate()

            Try
                ' An empty result with no shapes gets a message in A1. This exit restores the
                ' application settings but skips EndPrb and Me.Close, so the form stays open. An
                ' error inside the test is swallowed and processing continues.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.UsedRange) = 0 And Globals.ThisAddIn.Application.ActiveSheet.Shapes.Count = 0 Then
                    Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(1, 1).Value = "No Records available"
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

            If GlobalVariable1.DB_Trendline15 = "Sparklines" Then
                ' Rows on the target start at 1, so lastrow1 equals the number of groups written.
                Dim lastrow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' ============Add Sparkline
                Dim RangeAdr As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Try
                    ' An address such as "$A$1:$H$9" becomes "H9", giving a source of C1:H9. A
                    ' single-cell used range has no ":", so index 1 fails and the Catch skips both
                    ' the sparklines and their colours.
                    RangeAdr = Split(RangeAdr, ":")(1)
                    RangeAdr = RangeAdr.Replace("$", "")

                    If GlobalVariable1.DB_Trendline21 = "Summary" Then

                        ' The first Select is replaced at once by the second. The second leaves
                        ' the sparkline column selected, and the colour steps below reach the new
                        ' group through Selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & RangeAdr).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & lastrow1).Select()
                        If GlobalVariable1.DB_Trendline16 = "Lines" Then
                            ' The location column and the source block have the same row count, so
                            ' each cell gets one sparkline drawn from its own row. An unmatched
                            ' DB_Trendline16 creates no group; SparklineGroups.Item(1) below then
                            ' fails and is caught.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & RangeAdr)
                        ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & RangeAdr)
                        ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                            ' "WinLoss" maps to xlSparkColumnStacked100, which is Excel's win/loss
                            ' sparkline type.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & RangeAdr)
                        End If

                    ElseIf GlobalVariable1.DB_Trendline21 = "Details" Then
                        If FromDateRange <> "" Then
                            ' Details with a date shifts both the location and the source one
                            ' column right, to match the two key columns.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D1:" & RangeAdr).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & lastrow1).Select()

                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="D1:" & RangeAdr)
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="D1:" & RangeAdr)

                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$C$1:$C$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="D1:" & RangeAdr)
                            End If
                        Else


                            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:" & RangeAdr).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B" & lastrow1).Select()

                            If GlobalVariable1.DB_Trendline16 = "Lines" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkLine, SourceData:="C1:" & RangeAdr)
                            ElseIf GlobalVariable1.DB_Trendline16 = "Column" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumn, SourceData:="C1:" & RangeAdr)

                            ElseIf GlobalVariable1.DB_Trendline16 = "WinLoss" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("$B$1:$B$" & lastrow1).SparklineGroups.Add(Type:=Microsoft.Office.Interop.Excel.XlSparkType.xlSparkColumnStacked100, SourceData:="C1:" & RangeAdr)
                            End If

                        End If

                    End If

                    '=======Add Color

                    Globals.ThisAddIn.Application.Selection.SparklineGroups.Item(1).SeriesColor.ThemeColor = 5
                    ' Styling uses theme colours. A negative TintAndShade darkens the colour and a
                    ' positive one lightens it.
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
            ' xlPasteAll carries the source formatting into the pasted cells. Clearing every
            ' border, diagonals included, across the whole target sheet removes those carried-over
            ' lines.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select

            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            Globals.ThisAddIn.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone

            ' Columns are fitted after borders are cleared and before any chart is placed, so
            ' chart positioning below uses the final column widths.
            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Columns.AutoFit()

            Globals.ThisAddIn.Application.Worksheets(target_Ledg_sheet).Cells(1, 1).Select

            '============================================================Add Chart
            If GlobalVariable1.DB_Trendline15 = "Chart" Then

                Dim dataRange As String
                ' With TrendChartNewsheet on, the chart goes on a copy of the target sheet, and
                ' the target itself stays chart-free.
                If GlobalVariable1.TrendChartNewsheet = True Then


                    Dim desired_name As String = ""

                    ' Copy places the duplicate after the target and makes it the active sheet,
                    ' which the rename relies on.
                    Globals.ThisAddIn.Application.Sheets(target_Ledg_sheet).Copy(After:=Globals.ThisAddIn.Application.Sheets(target_Ledg_sheet))
                    Try

                        desired_name = "" & target_Ledg_sheet & "_Chart"
                        Globals.ThisAddIn.Application.ActiveSheet.Name = desired_name

                    Catch ex2 As Exception
                        ' When the plain name is taken or rejected, the current second (0 to 59)
                        ' is appended. A failure here is not caught locally and goes to the outer
                        ' Catch.
                        desired_name = "" & target_Ledg_sheet & "_Chart" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = desired_name
                    End Try

                    Globals.ThisAddIn.Application.Worksheets(desired_name).Activate()


                End If


                ' Application.Range without a sheet resolves against the active sheet, which is
                ' the same sheet whose used-range address was just read.
                dataRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(dataRange).Select()

                ' Selecting the new shape makes it ActiveChart for the calls that follow.
                Globals.ThisAddIn.Application.ActiveSheet.Shapes.AddChart.Select()
                Globals.ThisAddIn.Application.ActiveChart.ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlLine
                Globals.ThisAddIn.Application.ActiveChart.SetSourceData(Globals.ThisAddIn.Application.Range(dataRange))
                Globals.ThisAddIn.Application.ActiveChart.ApplyLayout(1)

                If GlobalVariable1.TrendChartPositionBelow = False Then

                    ' The chart spans seven columns starting just right of the data. With 6 used
                    ' columns it covers G1:M13. Column letters do not depend on the sheet, so
                    ' taking them from current_sheet gives the same letters as the active sheet.
                    Dim Tcolumncount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim starras As String = ""
                    Dim endras As String = ""
                    starras = Split(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, Tcolumncount + 1).Address, "$")(1)
                    endras = Split(Globals.ThisAddIn.Application.Worksheets(current_sheet).Cells(1, Tcolumncount + 7).Address, "$")(1)


                    Dim targetRange As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(starras & "1:" & endras & "13")

                    ' An embedded chart's Parent is its ChartObject, which holds position and
                    ' size.
                    Dim chartObject As Microsoft.Office.Interop.Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent

                    ' Set the chart's position and size to fit the target range
                    With chartObject

                        ' targetRange(1) is the top-left cell, and the chart is sized to cover the
                        ' whole range.
                        .Top = targetRange(1).Top
                        .Left = targetRange(1).Left
                        .Width = targetRange.Width
                        .Height = targetRange.Height
                    End With

                ElseIf GlobalVariable1.TrendChartPositionBelow = True Then
                    ' The chart starts two rows under the data. With 10 used rows it covers
                    ' A12:G25, leaving row 11 blank.
                    Dim Tcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Dim targetRange As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Tcount + 2 & ":G" & Tcount + 15)


                    Dim chartObject As Microsoft.Office.Interop.Excel.ChartObject = Globals.ThisAddIn.Application.ActiveChart.Parent

                    ' Set the chart's position and size to fit the target range
                    With chartObject

                        .Top = targetRange(1).Top
                        .Left = targetRange(1).Left
                        .Width = targetRange.Width
                        .Height = targetRange.Height
                    End With

                End If

            End If


            '============================================================================================

            EndPrb()


            ' On success the settings are restored before the form closes.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            Me.Close()

        Catch ex As Exception

            ' Any failure is reported to the user, then ends the same way as success. The partly
            ' built trend sheet is left in the workbook, and the source column keeps its pasted
            ' values.
            EndPrb()

            ' The settings are restored before the message box, so Excel is responsive while the
            ' message is shown.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            ' Only the exception text is shown; no log or retry follows.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)

            Me.Close()

        End Try

        '========================================================================
    End Sub


End Class
