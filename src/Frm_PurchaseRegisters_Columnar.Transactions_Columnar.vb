' Turns a six-column purchase register on the active sheet into a columnar layout, working through
' the add-in's Excel application object, mostly by selecting cells and acting on the selection.
' Transactions_Columnar sorts the rows and folds two amount columns into one net amount. It then
' walks groups of rows that share columns C and D, moving rows whose ledger is in
' Ary_ListOfSelectedLedgerNames upward and spreading later rows' amounts into per-ledger columns
' on the group's first row. Emptied rows are then filtered out and deleted. When
' Chk_GroupByLedgerNames is checked, a copy is summed per ledger through a query whose results
' FrmNavigate exports to a new sheet.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each step relies on the column layout left by the previous one. After the net-amount step
    ''' the amount sits in column E and old F and G are gone, which both loops, the field-5 filter
    ''' and the grouping query assume. Most calls sit in Try blocks that swallow errors, so a
    ''' failing step is skipped silently and later steps run on whatever layout remains.
    ''' </summary>
    Private Sub Transactions_Columnar()
        Dim tst As String
        Try
            ' Runs before the used range is read; any error from it is ignored.
            Del_EmpCol()
        Catch ex As Exception

        End Try

        tst = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' UsedRange.Rows.Count is a count, so it equals the last data row only when the used range
        ' starts in row 1. Every later range and both loops stop at this value, which is taken
        ' before any rows are moved or deleted.
        Dim lastrown As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrown & "").Select()
            ' Clearing first keeps keys from an earlier sort on this sheet from being applied
            ' again alongside the five added below.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Clear()

            ' Keys in priority order are A, C and D ascending, then F and E descending, so rows
            ' equal in A, C and D end up next to each other for the grouping loops.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrown & ""))
                ' Header xlYes keeps row 1 out of the sort, so the column titles stay on top.
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' If the worksheet Sort object throws, the same five keys and settings are applied
            ' through the sheet's AutoFilter.Sort. Errors in this Catch are not caught, so they
            ' leave the method.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrown & "").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrown & ""), SortOn:= _
                Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:= _
                Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(tst & "").AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & lastrown & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        ' Inserting a blank column at E moves the old E and F to F and G.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' In R1C1 form this is F minus G on the same row, that is the old E less the old F; for
        ' example, 500 and 120 give 380.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Try

            ' Copies the relative formula down to row lastrown; if AutoFill fails, only E2 holds a
            ' value.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrown & ""))
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrown & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' Pasting values over the formulas fixes the numbers before F:G are deleted, which would
        ' otherwise turn the formulas into reference errors.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                    False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        ' From here on the data spans A to E, with the net amount in E.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' ls counts non-selected rows seen since the last selected row or since the start of the
        ' current C/D group; Cp and cd hold that group's key.
        Dim ls As Integer = 0
        Dim Cp As String = ""
        Dim cd As String = ""
        Dim cp1 As String = ""
        Dim cd1 As String = ""
        For Cell2 As Integer = 2 To lastrown
            If Cell2 = 2 Then
                Cp = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & Cell2 & "").Value
                cd = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & Cell2 & "").Value
            Else
                cp1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & Cell2 & "").Value
                cd1 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & Cell2 & "").Value
                ' A change in either C or D starts a new group and resets the counter, so a row is
                ' never moved above its own group's first row.
                If Cp = cp1 And cd = cd1 Then
                Else
                    ls = 0
                    Cp = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & Cell2 & "").Value
                    cd = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & Cell2 & "").Value
                End If
            End If
            Dim ldCurrent As String
            ldCurrent = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & Cell2 & "").Value
            If Ary_ListOfSelectedLedgerNames.Contains(ldCurrent) Then
                Try
                    ' True only when ls is zero, meaning the selected row follows a selected row
                    ' or opens its group, so there is nothing to move.
                    If Cell2 = Cell2 - ls Then
                        GoTo SkipMove
                    End If
                Catch ex As Exception
                End Try
                ' Cutting the row and inserting it ls rows higher pushes the skipped rows down by
                ' one. For example, in a group at rows 10 to 12 where only row 12's ledger is
                ' selected, row 12 moves to row 10 and the old rows 10 and 11 become 11 and 12.
                ' Rows below the moved span keep their positions, so the loop index stays valid.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & Cell2 & ":" & Cell2 & "").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("" & Cell2 - ls & ":" & Cell2 - ls & "").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
SkipMove:
                ' After a move or skip the counter restarts, so the next selected row only climbs
                ' over non-selected rows that come after this one.
                ls = 0
            Else
                ls = ls + 1
            End If
        Next
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' With alerts off the save shows no prompts; the workbook is saved with the reordered rows
        ' before the spreading loop changes them.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Dim cp2 As String = ""
        Dim cd2 As String = ""
        Dim cp3 As String = ""
        Dim cd3 As String = ""
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim m3 As String = ""

        ' Second pass over the same rows: cp2 holds the row number of the current group's first
        ' row, and cp3 and cd3 hold that row's C and D values.
        For m As Integer = 2 To lastrown
            Try
                If m = 2 Then
                    cp2 = m
                    cp3 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & m & "").Value
                    cd3 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & m & "").Value
                Else
                    m1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & m & "").Value
                    m2 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & m & "").Value
                    If cp3 = m1 And cd3 = m2 Then
                        ' Taken fresh for each row, so a ledger that has no column yet is placed
                        ' just right of the current last used column.
                        Dim color As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            ' m1 and m2 are reused here for this row's ledger name in B and its
                            ' net amount in E.
                            m1 = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & m & "").Value
                            m2 = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & m & "").Value
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            Dim lrow As String
                            ' Searches row 1 for a header whose whole text equals the ledger name.
                            ' If none exists, Find returns Nothing and Select throws, which sends
                            ' control to the Catch that creates the column.
                            Globals.ThisAddIn.Application.Selection.Find(What:=m1 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                                LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                                MatchCase:=False, SearchFormat:=False).Select()
                            lrow = Globals.ThisAddIn.Application.Selection.Address
                            ' The result of REMOVEALPHA on the found cell's address is used as the
                            ' column part of a reference whose row is cp2, the group's first row.
                            lrow = REMOVEALPHA(lrow)
                            Try
                                ' An existing value is added to rather than overwritten, so
                                ' several rows of one ledger in a group accumulate; for example,
                                ' 200 already there plus 50 gives 250.
                                If Globals.ThisAddIn.Application.ActiveSheet.Range("" & lrow & "" & cp2 & "").Value = 0.0 Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & lrow & "" & cp2 & "").Value = m2

                                Else
                                    Dim le, var As Double
                                    le = Globals.ThisAddIn.Application.ActiveSheet.Range("" & lrow & "" & cp2 & "").Value
                                    var = le + m2
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & lrow & "" & cp2 & "").Value = var
                                End If
                            Catch ex As Exception
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("" & lrow & "" & cp2 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Blanking E marks the row as folded into the group's first row; the
                            ' blank-E filter further down deletes such rows.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & m & "").Value = ""
                        Catch ex As Exception
                            ' New ledger: its name is cut into row 1 one column past the used
                            ' range as a new header. Its amount is cut into that column on the
                            ' group's first row, leaving B and E of this row empty.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & m & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, color + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & m & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(cp2, color + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        End Try
                    Else
                        ' A new C/D pair makes this row the group's first row; its own ledger and
                        ' amount stay in B and E and are not spread.
                        cp2 = m
                        cp3 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & m & "").Value
                        cd3 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & m & "").Value
                    End If
                End If
            Catch ex As Exception
            End Try
        Next

        Try
            ' Runs again after the spreading loop, with errors ignored.
            Del_EmpCol()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selection.AutoFilter toggles the filter on row 1; the header cells from A rightwards
            ' are then bolded and centred.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection.Font
                .Bold = True
            End With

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
            ' Toggles AutoFilter on the same cell again, before a filter is reapplied over the
            ' full range below.
            Globals.ThisAddIn.Application.Selection.AutoFilter
            Dim lastcol As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            ' The text after the colon is the used range's bottom-right corner; the REMOVEALPHA
            ' result is used as the last column in the ranges that follow.
            Dim spe As String() = lastcol.Split(":")
            lastcol = spe(1).ToString
            lastcol = REMOVEALPHA(lastcol)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & lastcol & "" & lastrown & "").Select()
            ' Field 5 is column E, and criterion "=" shows rows whose E is blank, which are the
            ' rows emptied by the spreading loop; those rows of the selection are then deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & lastcol & "$" & lastrown & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Removes the filter so every remaining row is shown again.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            ' Columns from E rightwards, including the ledger columns added above, get width 18,
            ' and the header row wraps to fit long ledger names.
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
            If Chk_GroupByLedgerNames.Checked = True Then


                Dim Currsheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' The copy is placed after the current sheet and becomes active, so the grouping
                ' below works on the copy and leaves the columnar sheet unchanged.
                Globals.ThisAddIn.Application.Sheets(Currsheet & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))

                Try
                    Dim newrootName As String = "PurcRegCol_GrpBySelLed"
                    ' If the name lookup or the rename fails, the copy keeps the name Excel gave
                    ' it.
                    Dim shnamed As String = GlobalVariable1.ListOfSheetNames(newrootName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shnamed
                Catch ex As Exception
                End Try


                Dim lstr As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim lastcol As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim spe As String() = lastcol.Split(":")
                lastcol = spe(1).ToString
                lastcol = REMOVEALPHA(lastcol)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & lastcol & "" & lstr & "").Select()

                Try
                    ' Replacing an empty whole-cell match with "0" fills blank cells in the used
                    ' range, so every amount column holds numbers before it is summed.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:= _
                        Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:" & lastcol & "").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                GlobalVariable1.HarmoniseColumnName()
                ' Deleting C:D and then A leaves the ledger name in column A and the amounts from
                ' column B on, which matches the loop below that starts at column 2.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Delete


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Delete

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    STartProgressBar()
                    Dim actsh As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim OPRstr As String = ""
                    Dim lcolname As Object
                    Dim col As Object
                    Try
                        lcolname = Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.Count
                        ' For each header from column 2 on, adds a term such as
                        ' Round(Sum([Freight]),2) As [Freight], and the trailing comma is trimmed
                        ' after the loop.
                        For col = 2 To lcolname
                            Dim colname As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value

                            Dim OPR As String = "Round(Sum([" & colname & "]),2) As [" & colname & "],"
                            OPRstr = OPRstr + OPR
                        Next
                        OPRstr = OPRstr.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                    GFName = "DayBook_Extract"
                    ' Reads the sheet as table [name$] and groups by the column headed LedgerName.
                    ' With amount headers X and Y, it yields one row per ledger holding its row
                    ' count and the sums of X and Y rounded to two places.
                    Dim TQRY As String = "SELECT [LedgerName] As GrpByOnLedgerName,Count([LedgerName]) As [Count]," & OPRstr & " From [" & actsh & "$] Group By [LedgerName] Order By [LedgerName] Asc"
                    ' The query text, GFName and the workbook's full path in s are all set before
                    ' FrmResultsEarlyBinding is called.
                    gREQryStr = TQRY
                    Dim LoopName As String = ""
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Dim frm As FrmNavigate = New FrmNavigate
                    With frm
                        If FrmResultsEarlyBinding() = True Then
                            ' An empty result deletes the copied sheet, tells the user and leaves
                            ' the method, so no grouped sheet is produced.
                            If cDs.Tables(0).Rows.Count = 0 Then
                                EndProgressBar()
                                Globals.ThisAddIn.Application.Sheets(actsh).Delete
                                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            .LoadClassify()

                            .ExportToExcel()
                            ' The sheet active after ExportToExcel is taken as the exported
                            ' result, and its name is kept so it can be reselected once the copy
                            ' is deleted.
                            LoopName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        End If
                    End With
                    Try
                        ' Alerts are off, so the intermediate copy is deleted without a prompt,
                        ' leaving the columnar sheet and the grouped result.
                        Globals.ThisAddIn.Application.Sheets(actsh).Delete
                        Globals.ThisAddIn.Application.Sheets(LoopName).Select()
                        Try
                            Dim newrootName As String = "GrpBy4SelLedgers"
                            Dim shnamed As String = GlobalVariable1.ListOfSheetNames(newrootName)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = shnamed
                        Catch ex As Exception
                        End Try

                        ' Column A holds ledger names and is left-aligned; the count and sums from
                        ' B on are right-aligned; the sums from C on get Comma style.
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
                        ' Same width and header wrapping as the columnar sheet, applied to the
                        ' grouped result.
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
                    Add_Filter()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
