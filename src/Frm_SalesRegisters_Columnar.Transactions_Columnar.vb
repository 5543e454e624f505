' Reshapes a sales register on the active Excel sheet into a columnar layout. The rows are sorted
' and a net amount is computed in column E. Rows sharing the values in columns C and D are then
' collapsed onto the first row of their run, and each ledger named in column B gets its own row-1
' header column holding that ledger's amount. Rows left with an empty E are removed through an
' AutoFilter, and the sheet is formatted. When Chk_GroupByLedgerNames is checked, a copy is summed
' per ledger by a SQL query placed in shared fields before FrmResultsEarlyBinding and FrmNavigate
' run. Each step depends on the column letters, row numbers and Excel selection left by the step
' before it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb


Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step reads and writes through ActiveSheet or the current Selection. Most steps sit in
    ''' Try blocks that swallow exceptions, so a failing step is skipped and the next one still runs
    ''' on whatever state was left.
    ''' </summary>
    Private Sub Transactions_Columnar()
        '=========================DELETE EMPTY COLUMNS
        Try
            ' Any exception from Del_EmpCol is ignored, so the sort below runs regardless.
            Del_EmpCol()

        Catch ex As Exception
        End Try

        '=========================
        Dim aRangeName As String
        ' The name is kept so the Worksheets(aRangeName) lookups below address the same sheet as
        ' ActiveSheet.
        aRangeName = Globals.ThisAddIn.Application.ActiveSheet.Name

        'To Determine how many rows are there
        Dim I1 As Integer
        ' UsedRange.Rows.Count is used as the last row number, which matches only when the used
        ' range starts at row 1. It is read once here and not refreshed, so both later loops still
        ' run to this row after rows are moved or emptied.
        I1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        '=========================
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & I1 & "").Select()

            ' SortFields.Add appends, so stale keys from an earlier sort are cleared first;
            ' otherwise they would keep priority over the keys added below.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Clear()
            ' Keys apply in the order added: A ascending, then C and D ascending, then E and F
            ' descending. Rows sharing A, C and D end up adjacent, which both loops below rely on
            ' to detect runs.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).Sort
                ' The range includes row 1, and Header = xlYes keeps that header out of the sort;
                ' only columns A to F are rearranged.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & I1 & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

            ' If the worksheet-level sort throws, the same five keys are retried through the
            ' sheet's AutoFilter.Sort object. This block has no Try of its own, so a failure here
            ' leaves the method.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & I1 & "").Select()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & I1 & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(aRangeName).AutoFilter.Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:F" & I1 & ""))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        End Try

        'DELETION OF NON QUALIFICAITON ITEMS

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        ' Inserting a column at E shifts the original E and F to F and G, making room for the
        ' computed amount.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
        ' In R1C1 notation, RC[1]-RC[2] is the cell one column right minus the cell two columns
        ' right, i.e. old E minus old F. For example, 500 in F and 120 in G gives 380.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
        Try
            ' AutoFill copies the formula down to row I1. An exception from AutoFill is ignored,
            ' and the copy-as-values step still runs.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & I1 & ""))
        Catch ex As Exception
        End Try


        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & I1 & "").Select
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
        ' Pasting values over the formulas fixes the results before F:G are deleted below;
        ' otherwise the formulas would lose their source cells.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        ' After this delete, the register again spans A to E, with the net amount in E.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        ' TotalRows counts the rows in the current C/D run passed over since the run began or
        ' since the last selected-ledger row. It resets to 0 on every run change and after every
        ' selected row.
        Dim TotalRows As Integer = 0

        Dim ColCToCompare As String = ""
        Dim ColDToCompare As String = ""
        Dim PreColCToCompare As String = ""
        Dim PreColDColToCompare As String = ""

        Dim X As Integer


        ' Within each run of equal C and D, a row whose ledger in B is in
        ' Ary_ListOfSelectedLedgerNames is moved up past the rows counted in TotalRows. Cutting
        ' row X and inserting it higher only shifts the rows between the two positions, so rows
        ' below X keep their numbers and the loop index stays valid.
        For X = 2 To I1 Step 1
            ' Row 2 only seeds the run keys; from row 3 on, a change in either C or D starts a new
            ' run.
            If X = 2 Then

                ColCToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X & "").Value
                ColDToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X & "").Value
            Else
                PreColCToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X & "").Value
                PreColDColToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X & "").Value
                ' The empty Then branch keeps the row in the current run, so TotalRows keeps
                ' counting from where it was.
                If ColCToCompare = PreColCToCompare And ColDToCompare = PreColDColToCompare Then
                Else
                    TotalRows = 0
                    ColCToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X & "").Value
                    ColDToCompare = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X & "").Value
                End If
            End If

            Dim LedgerName As String

            LedgerName = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & X & "").Value

            If Ary_ListOfSelectedLedgerNames.Contains(LedgerName) Then
                ' X <> X - TotalRows is true exactly when TotalRows is not zero, so a selected row
                ' with no skipped rows above it in the run stays in place.
                If X <> X - TotalRows Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(X & ":" & X & "").Select()
                    Globals.ThisAddIn.Application.Selection.Cut()
                    ' Example: in a run starting at row 10 whose rows 10 and 11 hold other
                    ' ledgers, TotalRows is 2 at row 12. A selected ledger at row 12 is therefore
                    ' cut and inserted at row 10, pushing the other two down to 11 and 12.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(X - TotalRows & ":" & X - TotalRows & "").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                End If
                TotalRows = 0
            Else
                TotalRows = TotalRows + 1
            End If
        Next

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        ' With alerts off, Excel shows no prompt during the save, which writes the reordered sheet
        ' to the workbook file.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ActiveWorkbook.Save()


        '===================================================Replacing the selected rows 

        Dim FoundFNo As String = ""

        Dim FoundFColNo As String
        Dim PreFoundFColNo As String = ""

        Dim ColCToComare_ As String = ""
        Dim PreColCToComare_ As String = ""
        Dim ColDToComare_ As String = ""
        Dim PreColDToComare_ As String = ""

        Dim IfThereISItem As String = ""

        ' The first row of each C/D run is the anchor, and its row number is held in FoundFNo.
        ' Each later row in the run has its E amount moved onto the anchor row, under a row-1
        ' column headed by that row's ledger name from B. Its own E cell is then left empty.
        For X1 = 2 To I1 Step 1
            Try
                If X1 = 2 Then
                    FoundFNo = X1
                    ColCToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X1 & "").Value
                    ColDToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X1 & "").Value
                Else
                    PreColCToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X1 & "").Value
                    PreColDToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X1 & "").Value
                    If PreColCToComare_ = ColCToComare_ And PreColDToComare_ = ColDToComare_ Then

                        ' C_Rows is the used-range column count, taken as the last used column so
                        ' that C_Rows + 1 is the first free column. It is re-read per row, so a
                        ' column added for one ledger is counted before the next is added.
                        Dim C_Rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            PreFoundFColNo = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & X1 & "").Value
                            IfThereISItem = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & X1 & "").Value
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                ' Find searches only row 1 for a header equal to the ledger name
                                ' (whole cell, case-insensitive). When none exists, Find returns
                                ' Nothing and calling Select on it throws, sending control to the
                                ' Catch below, which creates the column.
                                .Find(What:=PreFoundFColNo, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                                            SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                                            MatchCase:=False, SearchFormat:=False).Select()
                            End With
                            FoundFColNo = Globals.ThisAddIn.Application.Selection.Address
                            ' The found header's address, such as $H$1, goes through REMOVEALPHA,
                            ' and the result is joined with the anchor row number to address the
                            ' target cell.
                            FoundFColNo = REMOVEALPHA(FoundFColNo)
                            Try
                                ' Under late binding, an empty target cell compares equal to 0.0,
                                ' so the first amount for a ledger in a run is written directly
                                ' and later ones are added. For example, 300 already present plus
                                ' 150 from row X1 gives 450.
                                If Globals.ThisAddIn.Application.ActiveSheet.Range(FoundFColNo & FoundFNo).Value = 0.0 Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range(FoundFColNo & FoundFNo).Value = IfThereISItem
                                Else
                                    Dim Preval As Double
                                    Dim PostVal As Double
                                    Preval = Globals.ThisAddIn.Application.ActiveSheet.Range(FoundFColNo & FoundFNo).Value
                                    PostVal = Preval + CDbl(IfThereISItem)
                                    Globals.ThisAddIn.Application.ActiveSheet.Range(FoundFColNo & FoundFNo).Value = PostVal
                                End If
                            Catch ex As Exception

                            End Try
                            'FORMATTING
                            Globals.ThisAddIn.Application.ActiveSheet.Range(FoundFColNo & FoundFNo).Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Emptying E marks this row for removal by the blank-E AutoFilter
                            ' further down.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & X1 & "").Value = ""
                        Catch ex As Exception

                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & X1 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, C_Rows + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & X1 & "").Select()

                            Globals.ThisAddIn.Application.Selection.Cut()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(FoundFNo, C_Rows + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        End Try
                    Else
                        ' A row whose C or D differs becomes the new anchor, and its own ledger
                        ' and amount stay in B and E.
                        FoundFNo = X1
                        ColCToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & X1 & "").Value
                        ColDToComare_ = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & X1 & "").Value
                    End If
                End If
            Catch ex As Exception

            End Try
        Next


        '=========================DELETE EMPTY COLUMNS
        Try
            Del_EmpCol()

        Catch ex As Exception
        End Try



        Try
            ' After autofitting, the first AutoFilter call adds a filter on the header row. The
            ' header cells from A1 to the last contiguous cell on the right are then made bold and
            ' centered.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            'INSERTING FILTER AND AUTOFIT
            Globals.ThisAddIn.Application.Selection.AutoFilter()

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
            ' Range.AutoFilter with no arguments toggles the filter, so this second call removes
            ' the one added above before a filter with a criterion is set below.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            ' UsedRange.Address has the form $A$1:$K$40. The part after the colon passes through
            ' REMOVEALPHA, and the result is joined with I1 as the far corner of the filtered
            ' range.
            Dim varsForAuto As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim varsForAuto1() As String = varsForAuto.Split(":")
            varsForAuto = varsForAuto1(1).ToString
            varsForAuto = REMOVEALPHA(varsForAuto)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & varsForAuto & I1).Select()
            ' Field 5 is column E, and Criteria1 "=" shows only rows whose E is blank, which
            ' includes those emptied by the second loop. Deleting the entire rows of the selection
            ' while filtered removes those visible rows and keeps the anchors.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1" & ":$" & varsForAuto & "$" & I1).AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select

            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            ' Columns from E to the last contiguous header get width 18, and row 1 wraps text so
            ' long ledger names spread over several lines.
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

        'To Group by LedgerNames
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The finished sheet is copied, and the copy becomes the active sheet. Every later
            ' step works on that copy, leaving the columnar sheet unchanged.
            If Chk_GroupByLedgerNames.Checked = True Then
                Dim cWsName As String : cWsName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.Sheets(cWsName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Try
                    ' If renaming fails, the copy keeps Excel's default name; SheetNameLedger
                    ' below picks up whichever name it has.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("SalesRegCol_GrpBySelLed")
                Catch ex As Exception
                End Try

                Dim TCountOfRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim cAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim cvarsForAuto() As String = cAddress.Split(":")
                cAddress = cvarsForAuto(1).ToString
                cAddress = REMOVEALPHA(cAddress)


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & cAddress & TCountOfRow & "").Select()
                Try
                    With Globals.ThisAddIn.Application.Selection
                        ' Replacing an empty What with 0 as a whole-cell match fills the blank
                        ' cells of the used range, so the sums below meet numbers instead of
                        ' blanks.
                        .Replace(What:="", Replacement:="0", LookAt:=Excel.XlLookAt.xlWhole, _
                            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:" & cAddress & "").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                HarmoniseColumnName()
                ' Deleting C:D and then A leaves the ledger names formerly in B in column A and
                ' the amount columns from B onward. The loop below treats every column from B on
                ' as an amount to sum.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Delete

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    STartProgressBar()

                    Dim SheetNameLedger As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim SubQstr As String = ""
                    Dim dataCount As String


                    Try
                        ' One aggregate is built per column from B to the last used column, named
                        ' after its row-1 header. For headers NetAmount and Cash, the result after
                        ' TrimEnd is Round(Sum([NetAmount]),2) As [NetAmount],Round(Sum([Cash]),2)
                        ' As [Cash].
                        For K = 2 To Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.Count

                            dataCount = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, K).Value
                            SubQstr = SubQstr + "Round(Sum([" + dataCount + "]),2) As [" + dataCount + "],"
                        Next
                        SubQstr = SubQstr.TrimEnd(",")
                    Catch ex As Exception
                    End Try

                    Dim query As String


                    GFName = "DayBook_Extract"
                    ' The sheet is addressed as the table [name$], the form OLE DB uses for Excel
                    ' worksheets. Rows are grouped on the column headed LedgerName, which must
                    ' exist in row 1, and each group gets its row count and rounded sums.
                    query = "SELECT [LedgerName] As GrpByOnLedgerName,Count([LedgerName]) As [Count]," + SubQstr + " From [" + SheetNameLedger + "$] Group By [LedgerName] Order By [LedgerName] Asc"

                    ' The query, GFName and the workbook path in s are placed in shared fields
                    ' before FrmResultsEarlyBinding runs. cDs, tested after it returns True,
                    ' supplies the row count.
                    gREQryStr = query
                    Dim FrmName As String : FrmName = ""
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Dim frmResults As New FrmNavigate
                    With frmResults
                        If FrmResultsEarlyBinding() = True Then
                            ' When there are no rows, the copied sheet is deleted and the method
                            ' returns here.
                            If cDs.Tables(0).Rows.Count = 0 Then
                                EndProgressBar()
                                Try
                                    Globals.ThisAddIn.Application.Sheets(SheetNameLedger).Delete()
                                Catch ex As Exception
                                End Try
                                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return
                            Else
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ScreenUpdating = False
                                frmResults.LoadClassify()
                                frmResults.ExportToExcel()
                                ' The name of whichever sheet is active after ExportToExcel is
                                ' kept in FrmName as the result sheet.
                                FrmName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            End If
                        End If
                    End With

                    Try
                        ' The working copy is removed here. If FrmResultsEarlyBinding returned
                        ' False, FrmName is still empty, so selecting Sheets(FrmName) throws and
                        ' the Catch skips the rest of this formatting.
                        Globals.ThisAddIn.Application.Sheets(SheetNameLedger).Delete()


                        Globals.ThisAddIn.Application.Sheets(FrmName).Select()
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("GrpBy4SelLedgers")
                        Catch ex As Exception
                        End Try


                        ' Column A is left aligned, and B to the last contiguous header is right
                        ' aligned. Comma style starts at C, so column B keeps its own number
                        ' format.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                        Globals.ThisAddIn.Application.Range("A1").Select

                    Catch ex As Exception

                    End Try


                    'Formatiing done

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select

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
                    ' Add_Filter runs only on this path, since the no-rows branch returns before
                    ' reaching it.
                    Add_Filter()
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
