' Builds a columnar journal register from the active sheet. It copies the sheet, sorts the copy on
' columns A, C and D, and replaces the two amount columns with one net amount. It then folds each
' run of rows that share A, C and D into the run's first row. Each later row in a run has its
' amount moved under a row 1 header named after its column B value, and new header columns are
' appended to the right as new B values appear. The emptied rows are filtered out and deleted, and
' a work sheet named by a global is removed; every stage acts on the active sheet and the current
' selection, so the steps must run in the order written.
Imports System.Runtime.InteropServices
Imports WINCER_Tab
Imports System.Security.Cryptography
Imports WINCER_PF.GlobalVariables
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass over the active sheet. Most failures after the copy are swallowed by empty
    ''' Catch blocks, so a failed stage leaves the sheet partly processed instead of stopping the
    ''' routine.
    ''' </summary>
    Private Sub JournalReg_Columnar()

        ' Paired with EndProgressBar at the end and on the early exit below.
        STartProgressBar()

        Dim SheetName As String = Nothing
        Dim ActiveSheetWithData_Name As String
        Dim LastRow As Integer

        Dim BeforeFinalSheet_Address As String
        Dim BeforeFinalSheet_AddressArr() As String

        Dim CurrentSheet_Name As String


        Try
            '   'Keep Vch_Sht as Active Sheet and rename Vch_Sht with "Vch_Sheetname"
            CurrentSheet_Name = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(CurrentSheet_Name).Select()
            ' Copying after the active sheet makes the copy the new active sheet, so every later
            ' step works on the copy and the source sheet is left unchanged.
            Globals.ThisAddIn.Application.Sheets(CurrentSheet_Name).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            SheetName = ListOfSheetNames("JournalReg_Columnar")
            ' The copy is named with a "Vch_" prefix on the name ListOfSheetNames returns for this
            ' report.
            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetName
        Catch ex As Exception
            ' If the source is still active, the copy was never made and the routine stops. If the
            ' copy exists but the rename failed, work continues on it under its default name.
            If Globals.ThisAddIn.Application.ActiveSheet.Name = CurrentSheet_Name Then
                EndProgressBar()
                Exit Sub
            End If
        End Try

        'Identify last row with data
        'Ref:https://stackoverflow.com/questions/29380712/vba-last-filled-row-in-excel-form

        ActiveSheetWithData_Name = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' The used range's row count is taken as the last data row, which holds when the used
        ' range starts at row 1. This value stays the bottom row for every range below, even after
        ' columns are inserted and deleted.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        ' An address such as "$A$1:$H$120" is split at the colon, and its bottom-right part is
        ' kept. The REMOVEALPHA result is then used as the column part of range addresses.
        BeforeFinalSheet_Address = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        BeforeFinalSheet_AddressArr = BeforeFinalSheet_Address.Split(":")
        BeforeFinalSheet_Address = BeforeFinalSheet_AddressArr(BeforeFinalSheet_AddressArr.Length - 1).ToString
        BeforeFinalSheet_Address = REMOVEALPHA(BeforeFinalSheet_Address)


        'Sort data first by particulars and then by date
        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & BeforeFinalSheet_Address & LastRow).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()
            ' The first attempt sorts through the sheet's AutoFilter. If that throws, the Catch
            ' sorts on the same keys with the worksheet Sort instead.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).AutoFilter.Sort.SortFields.Clear()
            ' Keys apply in the order they are added, A then C then D, all ascending. This makes
            ' rows that share all three values adjacent, which the grouping loop depends on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).AutoFilter.Sort
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & BeforeFinalSheet_Address & LastRow).Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRow), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ActiveSheetWithData_Name).Sort
                ' The fallback sets its range explicitly from A1, with Header set to yes so that
                ' row 1 stays in place.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & BeforeFinalSheet_Address & LastRow))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlTopToBottom
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

        End Try


        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Inserting at E pushes the two amount columns from E:F to F:G.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        'Insert Column at column E by shifting the columns on its right side to the right
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' Relative formula that subtracts G from F on the same row. For example, 500 in F and 200
        ' in G gives 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"


        ' Copy Down
        'Ref:  https://analysistabs.com/excel-vba/insert-formula-drag-down/

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' A failed fill is ignored, since E2 already holds its formula.
        Try
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow))
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow).Select()
        ' Copying the column and pasting values over itself fixes the results as numbers. This
        ' must happen before F:G are deleted, or the formulas would lose their sources.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        'Paste Values Only
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False


        ' Removes the two original amount columns, leaving the net amount in E.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        'Now modify the particulars and amount
        Dim RW As String = ""
        ' CurrAccount and CurrCostCenter hold the open group's C and D values. PrevAccount and
        ' PrevCostCenter hold the current row's values.
        Dim CurrAccount As String = ""
        Dim CurrCostCenter As String = ""
        Dim CurrQty As String = ""
        Dim PrevAccount As String = ""
        Dim PrevCostCenter As String = ""
        Dim CurrAmount As String = ""

        ' Row 2 opens the first group. A group is a run of rows with the same column A, C and D
        ' values, which the sort makes contiguous. RW holds the group's first row, which keeps its
        ' own amount in E.
        For EachRow As Integer = 2 To LastRow
            ' An error on any row is ignored, and that row is left as it was.
            Try
                ' Row 2 only records the group's keys, because there is nothing before it to
                ' compare against.
                If EachRow = 2 Then
                    RW = EachRow
                    CurrAccount = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & EachRow).Value
                    CurrCostCenter = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & EachRow).Value

                Else
                    PrevAccount = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & EachRow).Value
                    PrevCostCenter = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & EachRow).Value

                    ' A row joins the open group only if C and D match the stored values and
                    ' column A matches column A of the group's first row, compared as strings.
                    If CurrAccount = PrevAccount And CurrCostCenter = PrevCostCenter And CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & EachRow).Value) = CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RW).Value) Then
                        Dim LastColumn As Integer
                        ' Re-read on every matched row, because the Catch below can append a
                        ' header column, and the next new column must go after it.
                        LastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            CurrQty = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & EachRow).Value
                            CurrAmount = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & EachRow).Value
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' Looks in row 1 for a header whose whole text equals this row's
                            ' column B value, ignoring case. If no header matches, Find returns
                            ' Nothing, Select throws, and control passes to the Catch that creates
                            ' the column.
                            Globals.ThisAddIn.Application.Selection.Find(What:=CurrQty, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim AcctItemColmnItr As String = Globals.ThisAddIn.Application.Selection.Address
                            ' The found header's address is reduced to its column part, which is
                            ' combined with RW below to reach the group's first row.
                            AcctItemColmnItr = REMOVEALPHA(AcctItemColmnItr)

                            'Qty under Item column
                            Globals.ThisAddIn.Application.ActiveSheet.Range(AcctItemColmnItr & RW).Value = Globals.ThisAddIn.Application.ActiveSheet.Range(AcctItemColmnItr & RW).Value + CDbl(CurrAmount)
                            ' The amount is added to whatever that cell already holds, so B values
                            ' that repeat within a group accumulate.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(AcctItemColmnItr & RW).Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Blanking E marks this row as folded, and the filter step below
                            ' deletes rows whose E is empty.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & EachRow).Value = ""


                        Catch ex As Exception
                            ' With no matching header, the row's B value is cut into row 1 just
                            ' past the used columns as a new header, and its amount is cut to that
                            ' column on the group's first row. For example, if rows 2–3 form a
                            ' group, row 3 has B value Y and no Y header exists, then Y becomes
                            ' the next header and row 3's amount lands in row 2 under it. The cut
                            ' leaves E blank, so row 3 is also deleted later.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & EachRow).Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColumn + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & EachRow).Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(RW, LastColumn + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        End Try

                    Else
                        ' A row that does not match closes the previous group and opens a new one;
                        ' its own amount stays in E.
                        RW = EachRow

                        CurrAccount = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & EachRow).Value
                        CurrCostCenter = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & EachRow).Value

                    End If
                End If

            Catch ex As Exception

            End Try
        Next

        ' Any failure here skips the rest of the formatting and row removal in this block.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selection.AutoFilter toggles the filter on the region around A1, so the result
            ' depends on whether a filter was already on. It is toggled again below.
            Globals.ThisAddIn.Application.Selection.AutoFilter

            ' Selects row 1 from A1 to the last filled cell on the right, then bolds and centres
            ' it as the header row.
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
            Globals.ThisAddIn.Application.Selection.AutoFilter

            'Filter records with Dr/Cr (Column E) value "" and delete those rows
            Dim BeforeFinalSheet_Address_JournalRegColumnarFinalSheet As String
            Dim BeforeFinalSheet_AddressArr_JournalRegColumnarFinalSheet() As String




            BeforeFinalSheet_Address_JournalRegColumnarFinalSheet = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            BeforeFinalSheet_AddressArr_JournalRegColumnarFinalSheet = BeforeFinalSheet_Address_JournalRegColumnarFinalSheet.Split(":")
            ' Measured again because header columns may have been appended since the first
            ' measurement. Index 1 is the bottom-right part of the address.
            BeforeFinalSheet_Address_JournalRegColumnarFinalSheet = BeforeFinalSheet_AddressArr_JournalRegColumnarFinalSheet(1).ToString
            BeforeFinalSheet_Address_JournalRegColumnarFinalSheet = REMOVEALPHA(BeforeFinalSheet_Address_JournalRegColumnarFinalSheet)


            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & BeforeFinalSheet_Address_JournalRegColumnarFinalSheet & LastRow).Select()
            ' Field 5 is column E, and the criterion "=" keeps only rows whose E is blank. These
            ' are the rows whose amounts were moved to their group's first row.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & BeforeFinalSheet_Address_JournalRegColumnarFinalSheet & "$" & LastRow).AutoFilter(Field:=5, Criteria1:="=")
            ' The selected rows are deleted while the filter is applied, and ShowAllData then
            ' clears the filter criteria.
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

        Catch ex As Exception

        End Try

        Try
            ' With alerts off, the sheet named by JournalRegColumnar_Sht2Delete is deleted without
            ' a confirmation prompt. The sheet named SheetName is then selected, which is not the
            ' "Vch_" copy.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(JournalRegColumnar_Sht2Delete).Delete()
            Globals.ThisAddIn.Application.Sheets(SheetName).Select()

        Catch ex As Exception

        End Try

        ' Reached on every path after the copy step, since each later stage catches its own
        ' errors.
        EndProgressBar()

    End Sub


End Class
