' Builds a columnar copy of the active sheet. The sheet is copied next to itself and renamed,
' columns with an empty header are dropped, OB and CB rows are removed, and the rows are sorted by
' columns A, C and D. A NetAmount column is then worked out in E as the old E minus the old F and
' frozen as values. Each row that shares A, C and D with the first row of its run is folded into
' that first row, under a row-1 heading that matches its column B text. Every step goes through
' the add-in's active sheet and selection, so each step relies on the one before leaving the copy
' active.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports WINCER_GRD
Imports Microsoft.Office.Interop.Word
Imports System.Data.SqlClient

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sorting by A, C and D keeps the rows of one group next to each other, which the folding loop
    ''' needs. Any failure in the first block is caught, and the method goes on to the sort with
    ''' whatever state the sheet is in.
    ''' </summary>
    Private Sub Code4Columnar()
        Dim k_ActiveWorkSheet As String
        Dim k_RecordCount As Integer
        Dim j_UsedRangeAddress As String
        Dim j As String()

        Dim j_WorkSheetName As String
        Dim ColAddress As String
        Dim NxtCol As Integer

        Try
            Try

                j_WorkSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Copying after the active sheet, which is the same sheet, puts the copy right
                ' after the original and makes the copy active. All later work changes only the
                ' copy.
                Globals.ThisAddIn.Application.Sheets(j_WorkSheetName).Select()
                ''Copy Sheet
                Globals.ThisAddIn.Application.Sheets(j_WorkSheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

                Try

                    ''Delete Column not If Balance Begin and Then Delete Column
                    ''Count No of Column
                    NxtCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count 'NEW
                    ' Columns are scanned from right to left, so deleting one does not shift any
                    ' column that has not been checked yet.
                    For i_CountCol As Integer = NxtCol To 0 Step -1

                        Dim yyy As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i_CountCol).Value

                        ' An empty header cell reads as Nothing, and VB's = treats Nothing as
                        ' equal to an empty string, so such columns are deleted.
                        If yyy = "" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i_CountCol).Select()

                            ''FIND LAST NOT EMPTY CELL
                            ColAddress = Globals.ThisAddIn.Application.Selection.Address
                            ' The REMOVEALPHA result is used as a column reference with "1"
                            ' appended, so the whole column of the empty header is deleted.
                            ColAddress = REMOVEALPHA(ColAddress)
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColAddress & "1").Select()
                            Globals.ThisAddIn.Application.Selection.EntireColumn.Delete()
                        End If
                    Next

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                ''SORTING ACCORDING To party name
                Try
                    ''Rename Current Sheet
                    Globals.ThisAddIn.Application.ActiveSheet.Name = j_WorkSheetName & "_Colnr"

                Catch ex As Exception
                    ' Excel sheet names are limited to 31 characters, so when the rename fails the
                    ' name is cut to its first 28. If that name cannot be set either, the copy
                    ' keeps the name Excel gave it.
                    Dim nameval = j_WorkSheetName & "_Colnr"
                    ' For example, a name that ends up 33 characters long after adding "_Colnr" is
                    ' cut to 28 characters.
                    If nameval.Length > 28 Then nameval = nameval.Substring(0, 28)

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = nameval
                    Catch ex2 As Exception
                    End Try

                End Try

                ''SORTING ACCORDING TO DATE

                ''Count Rows
                k_RecordCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                ''DELETE EXTRA COLUMN

                Try
                    ' Alerts are turned off so that deleting columns and rows does not stop for
                    ' confirmation prompts.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ''Count No od Column
                    Dim NxtCol1 As Integer
                    NxtCol1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    ' This repeats the empty-header sweep on the renamed copy and uses the same
                    ' right-to-left order.
                    For i_CountCol As Integer = NxtCol1 To 0 Step -1

                        Dim yyy As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i_CountCol).Value

                        If yyy = "" Then

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i_CountCol).Select()

                            ''FIND LAST NOT EMPTY CELL

                            ColAddress = Globals.ThisAddIn.Application.Selection.Address
                            ColAddress = REMOVEALPHA(ColAddress)
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ColAddress & "1").Select()
                            Globals.ThisAddIn.Application.Selection.EntireColumn.Delete()
                        End If
                    Next

                Catch ex As Exception

                End Try

                ''Find last column
                j_UsedRangeAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                ' The used-range address, such as "$A$1:$H$40", is split on the colon. The part
                ' after it gives the last column for the ranges built below, and the last row
                ' comes from k_RecordCount.
                j = j_UsedRangeAddress.Split(":")

                j_UsedRangeAddress = j(1).ToString
                j_UsedRangeAddress = REMOVEALPHA(j_UsedRangeAddress)

                Dim skipFilter As Boolean = False
                ' Find only checks that an OB entry exists in column C. With no match it returns
                ' Nothing, Select on it throws, and the OB/CB filter is skipped unless column C
                ' holds a CB entry.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                    ''SORTING ACCORDING TO PARTICULAR
                    Globals.ThisAddIn.Application.Selection.Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                            SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception
                    skipFilter = Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Find(What:="CB", LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, MatchCase:=False) Is Nothing
                End Try

                If Not skipFilter Then
                    ' Row 1 is left out of the selection so that the header survives the row
                    ' deletion below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & j_UsedRangeAddress & k_RecordCount & "").Select()
                    ' With the filter on column C showing only OB or CB rows, deleting the
                    ' selected rows removes those rows. ShowAllData then shows the remaining rows
                    ' again.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & j_UsedRangeAddress & "$" & k_RecordCount & "").AutoFilter(Field:=3, _
                      Criteria1:="=OB", Operator:=Excel.XlAutoFilterOperator.xlOr, _
                      Criteria2:="=CB")
                    Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This bolds the header cells from A1 to the last filled cell to its right.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        ' These values are read again because columns and rows may have changed above. The split
        ' on ":" needs a used range of more than one cell.
        k_ActiveWorkSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
        k_RecordCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        j_UsedRangeAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        j = j_UsedRangeAddress.Split(":")
        j_UsedRangeAddress = j(1).ToString
        j_UsedRangeAddress = REMOVEALPHA(j_UsedRangeAddress)

        Try
            ''Seleect All Cell Without 1st Row
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & j_UsedRangeAddress & k_RecordCount).Select()
            ''Activate Filter Range
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()

            ''Sorting According Party Name
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).AutoFilter.Sort.SortFields.Clear()
            ' The sort keys are A, then C, then D, all ascending. Rows with equal A, C and D end
            ' up next to each other, and the grouping loop below depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            ''Sorting According Particular
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            ''Sorting According Date
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            ' This path works only when the sheet has an AutoFilter. Otherwise the AutoFilter
            ' property gives nothing to sort, and the Catch block sorts through the worksheet's
            ' Sort object instead.
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).AutoFilter.Sort
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()

            End With
        Catch ex As Exception

            ''Seleect All Cell Without 1st Row
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & j_UsedRangeAddress & k_RecordCount).Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            ''Sorting According Particular
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            ''Sorting According Date
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & k_RecordCount), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(k_ActiveWorkSheet).Sort
                ' The fallback sort covers row 1 and states that it is a header, so the header row
                ' stays at the top.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & j_UsedRangeAddress & k_RecordCount))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        End Try


        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        ' A new column is inserted at E, so the old columns E and F move to F and G.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        ''SELECT FIRST COLUMN OF SUB LOOP
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' The R1C1 formula subtracts the cell two to the right from the cell one to the right,
        ' which is the old E minus the old F. For example, 500 and 200 give a NetAmount of 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

        Try

            ' When the data has only row 2, AutoFill has nothing to fill, and any error is
            ' ignored.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & k_RecordCount))
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & k_RecordCount & "").Select()
        ' The formulas are pasted back as values before F and G are deleted. Otherwise the
        ' NetAmount cells would refer to deleted cells.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues,
                   Operation:=Excel.Constants.xlNone, SkipBlanks:=False, _
                   Transpose:=False)

        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' firstcolname holds the row number of the current group's first row, as a string.
        ' srcolbledname and bstcell hold that row's C and D values. The Apply variables hold the C
        ' and D values of the row being checked.
        Dim firstcolname As String = ""
        Dim srcolbledname As String = ""
        Dim bstcell As String = ""
        Dim sstcell As String = ""
        Dim Applyfirstcolname As String = ""
        Dim Applysrcolbledname As String = ""
        Dim NetAmount As String = ""
        ' Row 2 always opens the first group. Each later row is either folded into the open group
        ' or opens a new one. Errors on one row are swallowed, and the loop moves on to the next
        ' row.
        For i_CountCol As Integer = 2 To k_RecordCount

            Try
                If i_CountCol = 2 Then
                    firstcolname = CStr(i_CountCol)
                    srcolbledname = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("C" & CStr(i_CountCol)).Value)
                    bstcell = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D" & CStr(i_CountCol)).Value)
                Else
                    Applyfirstcolname = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("C" & CStr(i_CountCol)).Value)
                    Applysrcolbledname = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D" & CStr(i_CountCol)).Value)
                    ' A row that differs in A, C or D starts a new group. The first row of a group
                    ' keeps its own amount in E.
                    If srcolbledname = Applyfirstcolname And bstcell = Applysrcolbledname And CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(i_CountCol)).Value) = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & firstcolname).Value) Then
                        ' The column count is taken before any new heading is added, so lastcol +
                        ' 1 is the first free column to the right. This holds when the used range
                        ' starts at column A.
                        Dim lastcol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                        Try
                            ' The row's column B text is the heading its amount goes under, and E
                            ' holds its NetAmount.
                            sstcell = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(i_CountCol)).Value
                            NetAmount = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & CStr(i_CountCol)).Value


                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' Row 1 is searched for a cell that matches the B text exactly,
                            ' ignoring case. If there is no match, Find returns Nothing, Select
                            ' throws, and the Catch block creates the heading.
                            Globals.ThisAddIn.Application.Selection.Find(What:=sstcell, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim x As String = ""
                            x = Globals.ThisAddIn.Application.Selection.Address
                            ' The address of the matching heading, passed through REMOVEALPHA, is
                            ' used as the column, and firstcolname is appended as the row. The
                            ' amount therefore lands on the group's first row.
                            x = REMOVEALPHA(x)
                            ' The amount is added to what the cell holds, so two rows of one group
                            ' with the same heading are summed.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(x & firstcolname & "").Value = CDbl(Globals.ThisAddIn.Application.ActiveSheet.Range(x & firstcolname & "").Value) + CDbl(NetAmount)

                            Globals.ThisAddIn.Application.ActiveSheet.Range(x & firstcolname & "").Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                            ' Clearing E marks this row for deletion by the blank filter at the
                            ' end.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & CStr(i_CountCol)).Value = ""

                        Catch ex As Exception
                            ' No heading exists yet, so the B text is cut into row 1 at the next
                            ' free column, and the amount is cut from E into that column on the
                            ' group's first row. Cutting also leaves this row's E empty. Example:
                            ' the group starts at row 2 and row 3 has B "Bank" and E 100. 100 is
                            ' moved to the new "Bank" column on row 2. A later row 4 of the same
                            ' group with "Bank" and 50 then finds that heading and makes it 150.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(i_CountCol)).Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lastcol + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()


                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & CStr(i_CountCol)).Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(firstcolname, lastcol + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        End Try

                    Else
                        ' A row that differs in A, C or D becomes the first row of a new group,
                        ' and its own amount stays in E.
                        firstcolname = CStr(i_CountCol)
                        srcolbledname = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("C" & CStr(i_CountCol)).Value)
                        bstcell = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D" & CStr(i_CountCol)).Value)
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments turns the filter on or off. This call and the one below
            ' it switch the sheet's filter state around the header formatting.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.[End](Excel.XlDirection.xlToRight)).Select()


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
            Dim lastcol_name As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim jj As String() = lastcol_name.Split(":")
            lastcol_name = jj(1).ToString
            lastcol_name = REMOVEALPHA(lastcol_name)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & lastcol_name & k_RecordCount & "").Select()
            ' Field 5 is column E, and the criterion "=" shows only blank cells. These are the
            ' rows folded into a group, so deleting the visible selected rows leaves one row per
            ' group, and ShowAllData then shows the rest.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & lastcol_name & "$" & k_RecordCount & "").AutoFilter(Field:=5, _
              Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


        Catch ex As Exception

        End Try
    End Sub
End Class
