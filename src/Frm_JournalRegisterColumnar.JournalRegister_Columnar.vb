' Builds a columnar journal register in Excel from whichever sheet is active when it runs.
' JournalRegister_Columnar copies that sheet, sorts the copy by columns A, C and D, and replaces
' two amount columns with a single net amount. It then walks the rows and folds each run of
' consecutive rows that share the same C and D values into the first row of the run. Each folded
' amount lands in a column headed by that row's column B value, and the emptied rows are filtered
' out and deleted. Every step works through the active sheet and the current selection, so each
' one depends on what the step before it left selected.
Imports System.Runtime.InteropServices
Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    Private Sub JournalRegister_Columnar()
        STartProgressBar()

        Dim strSheet_Name As String = Nothing
        Dim SheetName As String
        Dim rowcount As Integer
        Dim Last_Column As String

        Dim ArrayColumnaRange() As String

        'Create Sheet
        Try
            ' The copy is placed right after the source sheet and becomes the active sheet, so the
            ' rename below applies to the copy. If any step fails, the error is ignored and
            ' strSheet_Name may stay Nothing.
            Dim Strsheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(Strsheetname).Select()
            Globals.ThisAddIn.Application.Sheets(Strsheetname).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            strSheet_Name = GlobalVariable1.ListOfSheetNames("JournalReg_Columnar")
            Globals.ThisAddIn.Application.ActiveSheet.Name = strSheet_Name
        Catch ex As Exception

        End Try
        'End of creating sheet

        SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' rowcount is the used range's row count but is used as the last row number throughout,
        ' which holds only while the used range starts at row 1.
        rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Last_Column = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address  'Getting the Last Column
        ' The used-range address has the form first:last, for example "$A$1:$H$40", so element 1
        ' is the bottom-right cell. A used range of a single cell has no colon, and indexing
        ' element 1 then throws here.
        ArrayColumnaRange = Last_Column.Split(":")
        Last_Column = ArrayColumnaRange(1).ToString

        ' The REMOVEALPHA result becomes the end-column part of every "A2:" range built below.
        Last_Column = GlobalVariable1.REMOVEALPHA(Last_Column)


        ' Sorting goes through the sheet's AutoFilter first. When the sheet has no AutoFilter,
        ' that property is Nothing, the first call throws, and the catch sorts with the
        ' worksheet's Sort object instead.
        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" + Last_Column + "" & rowcount).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields.Clear()

            ' Keys apply in the order added: A, then C, then D, all ascending. Rows with equal C
            ' and D end up adjacent within the same A, and the merge loop depends on this because
            ' it compares only consecutive rows.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).AutoFilter.Sort
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = excel.Constants.xlTopToBottom
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With

        Catch ex As Exception

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" + Last_Column + "" & rowcount).Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields.Clear()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort.SortFields _
    .Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & rowcount), SortOn:=XlSortOn.xlSortOnValues, Order _
            :=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName).Sort

                ' Worksheet.Sort needs an explicit range; A1 is included, and Header = xlYes keeps
                ' the header row in place.
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" + Last_Column + "" & rowcount))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = excel.Constants.xlTopToBottom
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        End Try

        'Create Net Amount
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Inserting a blank column at E shifts the old E and F to F and G, so the R1C1 formula
        ' RC[1]-RC[2] reads old E minus old F on the same row. For example, 500 and 200 give a net
        ' amount of 300.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:= _
   XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[1]-RC[2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

        Try

            ' AutoFill copies the relative formula down to rowcount; if it fails, the error is
            ' ignored and only E2 holds the formula.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & rowcount))
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & rowcount).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        ' The formulas must be pasted as values before F:G are deleted, otherwise they would lose
        ' their inputs.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=excel.Constants.xlNone, SkipBlanks:= _
        False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Delete()

        'End of Creating Net Amount

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Dim rowindex2 As String = ""
        Dim value1 As String = ""
        Dim value2 As String = ""
        Dim COAcode1 As String = ""
        Dim COAcode2 As String = ""
        Dim Debit As String = ""
        Dim Credit As String = ""
        ' rowindex2, value1 and COAcode1 hold the first row of the current run and its C and D
        ' values. Debit and Credit hold the current row's C and D for the comparison, and Debit is
        ' later reused for that row's net amount.
        For z = 2 To rowcount

            Try

                If z = 2 Then
                    rowindex2 = z
                    value1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & z & "").Value
                    COAcode1 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & z & "").Value
                Else
                    Debit = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & z & "").Value
                    Credit = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & z & "").Value

                    ' A row matching the run start is folded into it: its column B value is
                    ' searched for as a whole header in row 1, and its net amount is added to that
                    ' header's column on the run's first row.
                    If value1 = Debit And COAcode1 = Credit Then
                        Dim columncound As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Try
                            value2 = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & z & "").Value
                            Debit = Globals.ThisAddIn.Application.ActiveSheet.Range("E" & z & "").Value
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            ' When no header matches, Find returns Nothing and calling Select on
                            ' it throws, which sends control to the catch that creates a new
                            ' header column.
                            Globals.ThisAddIn.Application.Selection.Find(What:=value2, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase _
    :=False, SearchFormat:=False).Select()
                            Dim ReplaceCell As String = Nothing
                            ReplaceCell = Globals.ThisAddIn.Application.Selection.Address
                            ' The found cell's address goes through REMOVEALPHA, and the result is
                            ' joined with rowindex2 to name the target cell.
                            ReplaceCell = GlobalVariable1.REMOVEALPHA(ReplaceCell)
                            Dim PriorAmount As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(ReplaceCell & "" & rowindex2 & "").Value
                            ' Empty cells count as 0. For example, a prior 300 plus a net of 150
                            ' gives 450 on the run's first row.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(ReplaceCell & "" & rowindex2 & "").Value = If(PriorAmount Is Nothing, 0, CDbl(PriorAmount)) + If(Debit = "", 0, CDbl(Debit))

                            Globals.ThisAddIn.Application.ActiveSheet.Range(ReplaceCell & "" & rowindex2 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            ' Clearing E marks the folded row for removal by the blank filter on
                            ' column E later.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & z & "").Value = ""
                        Catch ex As Exception
                            ' The new column is one past the used-range width read before this
                            ' try. Column B is cut into row 1 as the header and E into the run's
                            ' first row, which leaves E of row z empty as well. Later rows with
                            ' the same B value then find this header.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & z & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, columncound + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E" & z & "").Select()
                            Globals.ThisAddIn.Application.Selection.Cut()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowindex2, columncound + 1).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        End Try
                    Else
                        ' A row with a different C or D starts a new run, and that row keeps its
                        ' own B and E values in place.
                        rowindex2 = z
                        value1 = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & z & "").Value
                        COAcode1 = Globals.ThisAddIn.Application.ActiveSheet.Range("D" & z & "").Value
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


            ' Selection.AutoFilter toggles the filter on the header row, and the second call after
            ' formatting toggles it again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()


            ' Extends the selection from A1 to the last contiguous filled cell on its right, so
            ' the header formatting stops at the first blank header.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()

            Dim FilterLastColumn As String
            FilterLastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            Dim ArrayLastColumn() As String
            ArrayLastColumn = FilterLastColumn.Split(":")
            FilterLastColumn = ArrayLastColumn(1).ToString

            FilterLastColumn = GlobalVariable1.REMOVEALPHA(FilterLastColumn)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" + FilterLastColumn + "" & rowcount).Select()
            ' Field 5 is column E, and the criteria "=" matches blank cells. The filter therefore
            ' shows the rows emptied during folding before the selected rows from A2 down are
            ' deleted. ShowAllData then clears the filter.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" + FilterLastColumn + "$" & rowcount).AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.EntireRow.Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception
        End Try
        Try
            ' Alerts are turned off so Excel does not ask for confirmation before deleting the
            ' sheet named by Sht2Delete. Any failure, including a missing sheet, is ignored, and
            ' the new sheet is then selected.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Sht2Delete).Delete()
            Globals.ThisAddIn.Application.Sheets(strSheet_Name).Select()
        Catch ex As Exception

        End Try

        EndProgressBar()
    End Sub


End Class
