' Reshapes the active worksheet of a purchase register into a columnar layout and, when a checkbox
' is ticked, also summarises it per ledger through a query. The sheet is sorted, and columns E and
' F are folded into one net amount. Each run of rows sharing columns C and D is then merged into
' its first row. Each later row's amount moves under a row-1 header matching its column B text,
' and that header is created at the right edge when none exists. Rows left with a blank net amount
' are filtered out and deleted. When Chk_GroupByLedgerNames is checked, a copy of the result is
' grouped by a SQL string that is passed through the shared GFName, gREQryStr and s values to
' FrmResultsEarlyBinding and FrmNavigate, and the exported result replaces the copy.
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Drawing
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assumes the data starts in A1 with a header row. lastrow is the used-range row count and is
    ''' reused as the last data row through the whole method, even after rows are deleted. Most
    ''' steps sit in their own Try blocks with empty Catch parts, so a failing step is skipped and
    ''' later steps run on whatever state the sheet is left in.
    ''' </summary>
    Private Sub Transactions_Columnar4NotSelLedgers()
        Try
            Del_EmpCol()
        Catch ex As Exception
        End Try
        ' The sheet name is captured once so the Sort object can be reached through the workbook's
        ' Worksheets collection by name.
        Dim ac As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim lastrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' Rows are ordered by A, C and D ascending, then F and E descending. This puts all
            ' rows sharing C and D next to each other, which the merge loop below depends on.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrow & "").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrow & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' The same five-key sort is applied through the AutoFilter's own Sort object, reached
            ' only when the worksheet-level sort throws. If this one throws too, the exception
            ' leaves the method.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrow & "").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ac & "").AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrow & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' A new column is inserted at E, pushing the old E and F to F and G.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' Net amount is the column to the right minus the one two to the right, that is F minus G.
        ' Example: old E of 1000 and old F of 150 give 850 in E.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Try
            ' Errors from the fill are ignored, and the value paste below still runs over E2 to E
            ' of lastrow.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow & ""))
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow & "").Select()
        ' Pasting the column onto itself as values freezes the differences, so deleting F:G next
        ' does not turn them into reference errors.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' ld_prv holds the row number, as text, of the first row of the current C/D group. ld_prc
        ' and gc_prv hold that row's C and D values. Every later matching row is merged into row
        ' ld_prv.
        Dim ld_prv As String = ""
        Dim ld_prc As String = ""
        Dim gc_prv As String = ""
        Dim val As String = ""
        Dim val1 As String = ""
        Dim ClName As String = ""
        Dim ClNameTot As String = ""
        For I As Integer = 2 To lastrow
            Try
                ' Row 2 always opens the first group and keeps its own net amount in E.
                If I = 2 Then
                    ld_prv = I
                    ld_prc = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & I & "").Value
                    gc_prv = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & I & "").Value
                Else
                    ClName = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & I & "").Value
                    ClNameTot = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & I & "").Value
                    ' A row continues the group only if both C and D equal the group's first row.
                    ' Any difference starts a new group in the Else branch, so correct merging
                    ' relies on the earlier sort.
                    If ld_prc = ClName And gc_prv = ClNameTot Then
                        ' cntcol is read for each row before any new header is added, so a newly
                        ' created header lands just right of the columns used at that moment.
                        Dim cntcol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            val = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & I & "").Value
                            val1 = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & I & "").Value
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' Searches row 1 for a cell whose formula text equals this row's
                            ' column B value as a whole cell, ignoring case. The search starts
                            ' after the active cell A1, so A1 is checked last. When nothing
                            ' matches, Find returns Nothing and the Select call throws, sending
                            ' control to the outer Catch, which creates the column.
                            Globals.ThisAddIn.Application.Selection.Find(What:=val & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim ColNm As String = Globals.ThisAddIn.Application.Selection.Address
                            ' The found header's address goes through REMOVEALPHA, and the result
                            ' is joined with the group's row number to address the target cell.
                            ColNm = REMOVEALPHA(ColNm)
                            Try
                                ' An empty target cell compares equal to 0.0 here, so the first
                                ' amount is written as is and later ones are added. Example: the
                                ' target holds 200 and this row's E is 50, so 250 is written. An
                                ' amount that cannot convert to a number makes the addition throw,
                                ' and the empty Catch leaves the target unchanged while the steps
                                ' below still clear this row's E.
                                If Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNm & "" & ld_prv & "").Value = 0.0 Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNm & "" & ld_prv & "").Value = val1
                                Else
                                    Dim val2 As Double = Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNm & "" & ld_prv & "").Value
                                    Dim val3 As Double = val2 + val1
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNm & "" & ld_prv & "").Value = val3
                                End If
                            Catch ex As Exception
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNm & "" & ld_prv & "").Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Clearing E marks this row as merged, so the blank-E filter after the
                            ' loop deletes it.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & I & "").Value = ""
                        Catch ex As Exception
                            ' No header matched, so the B cell is cut into row 1 as a new header
                            ' at column cntcol + 1. Then this row's amount is cut into that column
                            ' on the group's first row, leaving both B and E of this row empty.
                            ' Example: with five used columns, the header goes to F1 and the
                            ' amount to F of the group row.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & I & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cntcol + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & I & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(ld_prv, cntcol + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        End Try
                    Else
                        ' This row starts a new group: its row number and its C and D values are
                        ' remembered, and its own amount stays in E.
                        ld_prv = I
                        ld_prc = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & I & "").Value
                        gc_prv = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & I & "").Value
                    End If
                End If
            Catch ex As Exception
            End Try
        Next

        Try
            Del_EmpCol()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The first AutoFilter call toggles a filter on at A1. The header cells from A1 to the
            ' last contiguous filled cell are then bolded and centred, and the second AutoFilter
            ' call below toggles the filter off again.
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

            Dim sheetdetails As String
            ' The used range's address is split at the colon, and its second part, the
            ' bottom-right corner, goes through REMOVEALPHA to give the column part of the ranges
            ' below. A one-cell used range has no colon, so the index fails and the rest of this
            ' block is skipped.
            sheetdetails = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim sheetarr() As String = sheetdetails.Split(CChar(":"))
            sheetdetails = sheetarr(1).ToString
            sheetdetails = REMOVEALPHA(sheetdetails)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & sheetdetails & "" & lastrow & "").Select()
            ' Field 5 is column E, the net amount, and the criterion = shows only rows where E is
            ' blank, which are the rows merged away in the loop. Deleting the selected rows while
            ' the filter is on removes only the visible ones. ShowAllData then clears the filter.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & sheetdetails & "$" & lastrow & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            ' End on the whole-column selection works from E1, so the width applies from E to the
            ' last contiguous filled header.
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
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Grouping works on a copy. Copy with After places the duplicate right after the
            ' current sheet and makes it active, and the copy is renamed with the name
            ' ListOfSheetNames returns for the given base.
            If Chk_GroupByLedgerNames.Checked = True Then
                Dim sheetcd As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Sheets(sheetcd & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    Dim tabsname As String = "PurcRegCol_GrpByCorrLed"
                    Dim strsheetname = ListOfSheetNames(tabsname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = strsheetname
                Catch ex As Exception
                End Try
                Dim rowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim sheetdetails As String
                sheetdetails = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim sheetarr() As String = sheetdetails.Split(CChar(":"))
                sheetdetails = sheetarr(1).ToString
                sheetdetails = REMOVEALPHA(sheetdetails)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & sheetdetails & "" & rowCount1 & "").Select()
                Try
                    ' Empty cells in the used block are replaced by 0, so every amount column
                    ' feeds numbers rather than blanks into the sums of the query.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:" & sheetdetails & "").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                ' HarmoniseColumnName runs before columns C and D, and then A, are removed. The
                ' column left first after that is excluded from the sums built below, whose loop
                ' starts at column 2.
                Call HarmoniseColumnName()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    STartProgressBar()
                    Dim frmname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim colList As String = ""
                    Try
                        Dim j2 As Object
                        ' Each header from column 2 onward becomes a rounded sum. Headers
                        ' NetAmount and X give Round(Sum([NetAmount]),2) As
                        ' [NetAmount],Round(Sum([X]),2) As [X] once the trailing comma is trimmed.
                        For j2 = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.Count
                            Dim colHead As String
                            colHead = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j2).Value
                            colList = colList & "Round(Sum([" & colHead & "]),2) As [" & colHead & "],"
                        Next
                        colList = colList.TrimEnd(CChar(","))
                    Catch ex As Exception
                    End Try
                    GFName = "DayBook_Extract"
                    ' The query reads the copied sheet as a table named after it with a trailing
                    ' $, groups by LedgerName, counts rows per ledger and sums each amount column,
                    ' ordered by ledger name. GFName and gREQryStr are shared values set here,
                    ' before FrmResultsEarlyBinding is called.
                    Dim str As String = "SELECT [LedgerName] As GrpByOnLedgerName,Count([LedgerName]) As [Count]," & colList & " From [" & frmname & "$] Group By [LedgerName] Order By [LedgerName] Asc"
                    gREQryStr = str
                    Dim clNe As String = ""


                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName 'This Line is a Must
                    Dim FRS As New FrmNavigate
                    With FRS
                        ' When FrmResultsEarlyBinding returns True, the first table of cDs is
                        ' checked. With no rows, the copy is deleted, the user is told no records
                        ' were found, and the method exits.
                        If FrmResultsEarlyBinding() Then
                            If cDs.Tables(0).Rows.Count = 0 Then
                                EndProgressBar()
                                Globals.ThisAddIn.Application.Sheets(frmname).Delete()
                                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            ' LoadClassify and ExportToExcel are called on FRS in that order, and
                            ' the sheet active afterwards is taken as the exported result.
                            .LoadClassify()
                            .ExportToExcel()
                            clNe = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End If
                    End With
                    Try
                        ' The working copy is deleted and the result sheet is selected and
                        ' renamed. If FrmResultsEarlyBinding returned False, clNe is still empty,
                        ' the Select fails, and the rest of this block is skipped.
                        Globals.ThisAddIn.Application.Sheets(frmname).Delete()
                        Globals.ThisAddIn.Application.Sheets(clNe).Select()
                        Try
                            Dim tabsname As String = "GrpBy4CorrLedgers"
                            Dim strsheetname = ListOfSheetNames(tabsname)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = strsheetname
                        Catch ex As Exception
                        End Try
                        ' Column A holds GrpByOnLedgerName and is left-aligned. From B, the Count,
                        ' rightwards values are right-aligned, and from C, the sums, rightwards
                        ' the Comma style applies.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                        ' From A1 the selection extends to the last contiguous header, which is
                        ' then centred.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.Range("A1").Select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Applies to the grouped result the same column width and header wrapping
                        ' that the columnar sheet received.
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
                    ' Add_Filter is reached only on the path where grouping ran; the columnar
                    ' sheet alone never gets to it.
                    Add_Filter()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
