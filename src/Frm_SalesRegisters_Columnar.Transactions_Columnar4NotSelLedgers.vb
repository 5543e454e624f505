' Turns a transaction sheet in the active Excel workbook into a columnar register. Rows are sorted
' and a NetAmount column is computed from two amount columns. Rows that share the same column C
' and D values are folded into the first row of their run, and each extra ledger's amount moves
' into a column headed by that ledger name. Emptied rows are then filtered out and deleted, and
' the header row is formatted. When the group-by-ledger box is ticked, a copy is summed per ledger
' through an SQL query over the sheet, and FrmNavigate exports the result to a new sheet. Every
' step acts through Excel's active sheet and selection, so each step depends on the sheet and
' selection the previous one left active.
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime.InteropServices
Imports WINCER_Tab.CustomTabControl
Imports T_CAAT.CalendarNew

Imports WINCER_Tab
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient

Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Management
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on whatever sheet is active when called and expects headers in row 1 with data in
    ''' columns A to F. The layout changes as it runs: A to F, then A to E after NetAmount, then
    ''' extra ledger columns. A column letter therefore refers to the layout at that point. Most
    ''' steps swallow exceptions, so a failing step leaves the sheet partly processed rather than
    ''' raising.
    ''' </summary>
    Private Sub Transactions_Columnar4NotSelLedgers()

        ' Called before the sheet name and row count below are read; any error it raises is
        ' ignored.
        Try
            Del_EmpCol()
        Catch ex As Exception
        End Try

        Dim ActiveS As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' ws_ is the used range's row count and serves as the last row number in every range
        ' below. It matches the last data row only while the used range starts in row 1. It is
        ' read once, and no rows are added or removed before the merge loop ends.
        Dim ws_ As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try

            ' Sorts A1:F with row 1 as header: A, C and D ascending, then E and F descending.
            ' Sorting on C and D puts rows that share both values into consecutive runs within
            ' each A value. The merge loop relies on this, because it only compares each row with
            ' the first row of the current run.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ws_ & "").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ws_ & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
            ' If the sheet-level Sort throws, the same five keys are retried through the
            ' worksheet's AutoFilter.Sort object; an error here is not caught and leaves the
            ' method.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ws_ & "").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & ws_ & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveS & "").AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & ws_ & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        'Add NetAmount Column
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        ' Inserting at E shifts the old E and F to F and G, so the new column sits just left of
        ' the two amount columns it is computed from.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' In R1C1 notation RC[1] and RC[2] are the next two cells on the same row, so E = F - G;
        ' for example F = 1500 and G = 200 give a NetAmount of 1300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"   'Difference of the next two columns
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Try
            ' Errors from AutoFill are ignored, which would leave the formula only in E2.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ws_ & ""))
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & ws_ & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' Pasting the copied cells back as values freezes the results before F:G are deleted; left
        ' as formulas they would lose their source cells.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        ' After this delete the sheet has five columns, with the ledger name in B and NetAmount in
        ' E, the two cells the merge loop reads from each row.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        Dim Dr As String
        Dim Dr1 As String
        Dim Dr2 As String
        Dim LedName As String
        Dim prevDrA1 As String
        Dim prevDrA2 As String
        Dim Amount2 As String
        Dim Dr_Char As String
        Dim row_i As Integer
        Dim Total As Double
        Dim AddColRows As Integer

        Dr = ""
        Dr1 = ""
        Dr2 = ""
        LedName = ""
        prevDrA1 = ""
        prevDrA2 = ""
        Amount2 = ""
        ' Dr holds the first row of the current run, and Dr1 and Dr2 hold its C and D values. Each
        ' later row whose C and D equal these has its B ledger name and E amount moved onto row
        ' Dr, under a column headed by that ledger name. A row with different values starts a new
        ' run, so equal C and D pairs that are not adjacent form separate runs.
        For row_i = 2 To ws_ Step 1
            Try
                ' Row 2 always opens the first run; nothing is merged into it.
                If row_i = 2 Then
                    Dr = row_i
                    Dr1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & row_i & "").Value
                    Dr2 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & row_i & "").Value
                Else
                    prevDrA1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & row_i & "").Value
                    prevDrA2 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & row_i & "").Value
                    ' C and D are compared as text, since both are read into String variables; And
                    ' evaluates both sides.
                    If Dr1 = prevDrA1 And Dr2 = prevDrA2 Then
                        ' The column count is read before any column is added for this row, so
                        ' AddColRows + 1 is the first free column when a new ledger header is
                        ' needed.
                        AddColRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            LedName = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & row_i & "").Value
                            Amount2 = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & row_i & "").Value

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' Searches only row 1 for a header whose formula text equals the
                            ' ledger name, ignoring case. When nothing matches, Find returns
                            ' Nothing and the chained Select throws. That sends control to the
                            ' Catch below, which creates a new column for this ledger.
                            Globals.ThisAddIn.Application.Selection.Find(What:="" & LedName & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                            ' The found header's address goes through REMOVEALPHA, and the result
                            ' is used as the column part of an address on the anchor row Dr.
                            Dr_Char = Globals.ThisAddIn.Application.Selection.Address
                            Dr_Char = REMOVEALPHA(Dr_Char)
                            Try
                                ' An empty anchor cell also compares equal to 0, so the first
                                ' amount for a ledger is written directly. A later amount is
                                ' added: 250 already present plus an Amount2 of 100 gives 350.
                                ' Amount2 is text and is converted to a number by the addition.
                                ' Errors here are swallowed and the lines below still run.
                                If Globals.ThisAddIn.Application.ActiveSheet.Range("" & Dr_Char & "" & Dr & "").Value = 0 Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & Dr_Char & "" & Dr & "").Value = Amount2
                                Else
                                    Dim newDr As Double
                                    newDr = Globals.ThisAddIn.Application.ActiveSheet.Range("" & Dr_Char & "" & Dr & "").Value
                                    Total = newDr + Amount2
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & Dr_Char & "" & Dr & "").Value = Total
                                End If
                            Catch ex As Exception
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("" & Dr_Char & "" & Dr & "").Select()

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Clearing E marks this row as merged; rows left with an empty E are
                            ' removed by the filter-and-delete step after the loop.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & row_i & "").Value = ""
                        Catch ex As Exception
                            ' No header exists yet for this ledger. The name cell is cut to row 1
                            ' just past the last used column, where it becomes the new header. The
                            ' row's E amount is cut into the same column on row Dr. Cutting
                            ' empties both source cells, so this row is also removed later.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & row_i & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, (AddColRows + 1)).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & row_i & "").Select()

                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(Dr, (AddColRows + 1)).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        End Try
                    Else
                        ' A change in C or D starts a new run with this row as its anchor.
                        Dr = row_i
                        Dr1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & row_i & "").Value
                        Dr2 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & row_i & "").Value
                    End If
                End If

            Catch ex As Exception
            End Try


        Next

        ' Delete blank columns
        Try
            ' Called again now that the merge loop has cut and cleared cells; errors are ignored.
            Del_EmpCol()
        Catch ex As Exception
        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' AutoFilter without arguments toggles filtering. This call turns it on, the header
            ' from A1 to its last filled cell is then made bold and centred, and the second call
            ' turns filtering off again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Dim Lastcolname As String
            ' UsedRange.Address has the form first cell, colon, last cell. The part after the
            ' colon is the bottom-right cell, and REMOVEALPHA's result serves as the last column
            ' letter in the ranges below.
            Lastcolname = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim AddressParts() As String
            AddressParts = Lastcolname.Split(":")
            Lastcolname = AddressParts(1).ToString
            Lastcolname = REMOVEALPHA(Lastcolname)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Lastcolname & "" & ws_ & "").Select()

            ' Field 5 is column E, NetAmount, and "=" matches blank cells, so the rows left in
            ' view are those whose amount was moved or cleared in the loop. Selecting from A2
            ' keeps the header row out of the delete.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & Lastcolname & "$" & ws_ & "").AutoFilter(Field:=5, Criteria1:="=")
            ' Deletes the entire rows of the selection while the filter is applied; ShowAllData
            ' then clears the filter so all remaining rows are shown.
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            ' Columns from E to the last filled column get a fixed width of 18, and the header row
            ' wraps text so long ledger names fit within that width.
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 18
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        'GroupBy As Per Ledger Choosen
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Grouped output is built from a copy, so the columnar sheet above is left unchanged.
            If Chk_GroupByLedgerNames.Checked = True Then
                Dim SheetName As String
                SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Copy places the duplicate right after the active sheet and makes it active, and
                ' every following step works on it.
                Globals.ThisAddIn.Application.Sheets(SheetName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    Dim SheetNewName As String = "SalesRegCol_GrpByCorrLed"
                    ' ListOfSheetNames supplies the name for the copy from the requested base
                    ' name; if renaming fails, the copy keeps the name Excel gave it.
                    Dim SheetVar_SheetName As String = ListOfSheetNames(SheetNewName)            'CHECK SHEET NAME
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetVar_SheetName
                Catch ex As Exception
                End Try
                Dim RowsCount As Integer
                ' RowsCount and GetChar give the bottom-right corner of the copy's data, which
                ' bounds the blank replacement below.
                RowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim GetChar As String
                GetChar = Globals.ThisAddIn.Application.ActiveSheet.usedrange.Address
                Dim AddressParts() As String
                AddressParts = GetChar.Split(":")
                GetChar = AddressParts(1).ToString
                GetChar = REMOVEALPHA(GetChar)

                'Add Zero In To Empty Cells
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & GetChar & "" & RowsCount & "").Select()
                Try
                    ' Whole-cell blanks become 0, so every ledger column holds a number on every
                    ' row for the Sum in the query below.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:" & GetChar & "").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                HarmoniseColumnName()

                ' Deleting C:D and then A leaves the ledger name (formerly B) in column A and
                ' NetAmount plus the ledger columns from B on. That matches the query below, which
                ' groups on a column headed LedgerName and sums columns 2 onwards.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    STartProgressBar()
                    Dim newSheetName As String
                    newSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim colnames As String = ""
                    Dim ColumnCount As Object
                    Dim i As Object
                    Try
                        ColumnCount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.Count
                        ' Builds the select list from row 1 headers, column 2 to the last used
                        ' one. Headers NetAmount and Freight produce Round(Sum([NetAmount]),2) As
                        ' [NetAmount],Round(Sum([Freight]),2) As [Freight] once the trailing comma
                        ' is trimmed.
                        For i = 2 To ColumnCount Step 1
                            Dim Colname As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                            colnames = colnames & "Round(Sum([" & Colname & "]),2) As [" & Colname & "],"
                        Next
                        colnames = colnames.TrimEnd(","c)

                    Catch ex As Exception
                    End Try

                    'Build Query According To Options Choosen
                    gFName = "DayBook_Extract"
                    Dim OnMonthNames As String
                    ' The sheet is queried as a table named by its sheet name plus $. Rows are
                    ' grouped on LedgerName and returned as GrpByOnLedgerName, with a row count
                    ' and each summed column, ordered by ledger name.
                    OnMonthNames = "SELECT [LedgerName] As GrpByOnLedgerName,Count([LedgerName]) As [Count]," & colnames & " From [" & newSheetName & "$] Group By [LedgerName] Order By [LedgerName] Asc"
                    gREQryStr = OnMonthNames

                    'Execute Query And Paste
                    Dim NewShName As String = ""
                    ' The query and workbook path are left in shared variables rather than passed
                    ' as arguments, so they must be set before FrmResultsEarlyBinding is called.
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Dim f = New FrmNavigate
                    With f
                        'Binding with Dataset
                        If FrmResultsEarlyBinding() = True Then

                            'Binding with Dataset
                            If cDs.Tables(0).Rows.Count = 0 Then
                                ' No grouped rows: the temporary copy is deleted, the user is
                                ' told, and the method exits before any renaming or formatting.
                                EndProgressBar()
                                Try
                                    Globals.ThisAddIn.Application.Sheets(newSheetName).Delete()
                                Catch ex As Exception
                                End Try
                                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            ' LoadClassify and ExportToExcel write the dataset to a sheet, and
                            ' whichever sheet is active afterwards is taken as the output.
                            .LoadClassify()
                            .ExportToExcel()  'Insert data from dataset into Excel Sheet
                            NewShName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End If
                    End With

                    Try
                        ' The flattened copy is only the query's input and is deleted once results
                        ' are exported. If the export branch did not run, NewShName is still
                        ' empty, so selecting it throws and the formatting in this Try is skipped.
                        Globals.ThisAddIn.Application.Sheets(newSheetName).Delete()
                        Globals.ThisAddIn.Application.Sheets(NewShName).Select()

                        'CHECK SHEETNAME EXISTS
                        Try

                            ' The output is named by ListOfSheetNames from the base
                            ' GrpBy4CorrLedgers; a failure leaves the exported sheet's name
                            ' unchanged.
                            Dim SheetNewName As String = "GrpBy4CorrLedgers"
                            Dim SheetVar_SheetName As String = ListOfSheetNames(SheetNewName)            'CHECK SHEET NAME
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetVar_SheetName
                        Catch ex As Exception


                        End Try


                        ' Output layout: A holds the ledger name (left aligned) and B the Count,
                        ' right aligned along with every column after it. C onwards hold the
                        ' rounded sums in Comma style, and the header row is then centred.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                        Globals.ThisAddIn.Application.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 18
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .WrapText = True
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Excel.Constants.xlContext
                            .MergeCells = False
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    ' Add_Filter is the final step of the grouped output and runs whenever the
                    ' steps above did not throw past their own handlers.
                    Add_Filter()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try


    End Sub


End Class
