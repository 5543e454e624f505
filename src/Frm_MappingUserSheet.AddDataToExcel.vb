' Copies an extracted DataTable onto a new worksheet added after the last sheet of the active
' workbook, then shapes it into a voucher template layout. Values go first into a text-only table
' and are then written as a header row plus data rows, with the Date column sent as an OLE
' Automation serial number. The sheet is then sorted, saved, temporarily filtered and re-sorted,
' and can get an extra "IS Optional" column filled with Yes. Every step works on ActiveSheet, so
' the steps rely on the newly added sheet staying active, and several of them swallow their own
' errors.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core

Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a progress message for the whole run. GlobalVariable1.EndPrb is called both on success
    ''' and when an exception escapes, and that exception is then rethrown to the caller.
    ''' </summary>
    Protected Sub AddDataToExcel(ByVal ExtractDt As DataTable, Type As String)
        Dim NewSheetName As String

        Try
            NewSheetName = Nothing
            WINCER_PF.processThread.Show("Mapping data as per template...Please wait")
            ' Turns off redrawing and alert dialogs so the many cell writes and the saves below
            ' run without screen refreshes or prompts.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Passing the last sheet as the After argument appends the new sheet at the end. Excel
            ' makes it the active sheet, which every later ActiveSheet call depends on.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)
            Try
                ' If the name lookup or the rename fails, the new sheet keeps its default name and
                ' NewSheetName takes that name, so the sort block still works on this sheet.
                NewSheetName = GlobalVariable1.ListOfSheetNames("VchTemplate")
                Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
            Catch ex As Exception
                NewSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            ' FinalDt keeps ExtractDt's column names but stores every value as text. Captions swap
            ' "#" for ".", so a column named "Ref#No" gets the header "Ref.No" while lookups still
            ' use "Ref#No".
            Dim FinalDt As New DataTable
            For Each col As DataColumn In ExtractDt.Columns
                FinalDt.Columns.Add(col.ColumnName)
                FinalDt.Columns(col.ColumnName).Caption = col.ColumnName.Replace("#", ".")
            Next
            For Each dr As DataRow In ExtractDt.Rows
                Dim NewDr As DataRow
                NewDr = FinalDt.NewRow
                For Each dc As DataColumn In FinalDt.Columns
                    ' ToString turns DBNull into an empty string, so missing values become empty
                    ' text rather than nulls.
                    NewDr(dc.ColumnName) = dr(dc.ColumnName).ToString
                Next
                FinalDt.Rows.Add(NewDr)
            Next

            Dim dv As New DataView

            dv = FinalDt.DefaultView
            Dim dt As DataTable
            ' ToTable gives an independent copy. Since no sort or filter is set on the view, the
            ' rows keep their original order.
            dt = dv.ToTable
            Dim ColCount As Integer = 0
            Dim RowCount As Integer = 0
            Dim DateCell As DateTime = Nothing
            Dim DateCellString As String = Nothing

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            '---- For TOP Color
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            If chk_Inventory.Checked = False And chk_CostCentre.Checked = True And chk_BillWise.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            End If
            If chk_Inventory.Checked = False And chk_CostCentre.Checked = True And chk_BillWise.Checked = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            End If
            If chk_Inventory.Checked = True And chk_CostCentre.Checked = False And chk_BillWise.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
            End If
            If chk_Inventory.Checked = True And chk_CostCentre.Checked = True And chk_BillWise.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            End If
            If chk_Inventory.Checked = True And chk_CostCentre.Checked = True And chk_BillWise.Checked = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:V1").Select()
            End If


            'For BlueFront
            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With

            ' Column 2 stays in General format while data are written and sorted, and is switched
            ' to dd-MM-yyyy near the end.
            Globals.ThisAddIn.Application.ActiveSheet.Columns(2).NumberFormat = "General"
            For Each dcol As DataColumn In dt.Columns
                ColCount = ColCount + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCount) = dcol.Caption
            Next

            ' Overwrites the caption written to A1 by the loop above.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"

            For Each drow As DataRow In dt.Rows
                ' Data start at sheet row RowCount + 1 because row 1 holds the headers.
                RowCount = RowCount + 1
                ColCount = 0
                For Each dcol As DataColumn In dt.Columns
                    DateCell = Nothing
                    DateCellString = ""
                    ColCount = ColCount + 1
                    If dcol.ColumnName = "Date" Then
                        Try
                            ' FinalDt holds only strings, so this relies on a late-bound
                            ' conversion from string to DateTime. An empty or unparseable value
                            ' throws, the error is swallowed, and an empty cell is written. A
                            ' DateTime of 1 January 1900 gives ToOADate 2, written as "2".
                            DateCell = drow(dcol.ColumnName)
                            DateCellString = (DateCell.ToOADate).ToString
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCount + 1, ColCount) = DateCellString
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCount + 1, ColCount) = drow(dcol.ColumnName)

                    End If

                Next
            Next
            Dim strCell As String = Nothing
            Try
                Dim Cell As String = Nothing
                Dim Number As Integer
                ' Scans the used header columns. An address such as "$F$1" splits on "$" into "",
                ' "F" and "1", so index 1 is the column letter. If several headers read "Debit",
                ' the last one wins; if none does, strCell stays Nothing.
                Dim LastColNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                For Number = 1 To LastColNo
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Number).Value = "Debit" Then
                        Cell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Number).Address
                        strCell = Split(Cell, "$")(1)
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                ' The used range starts at A1, so its row count equals the last data row number. A
                ' header plus 50 rows gives 51, and the keys become B2:B51.
                Dim RowCountNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim shDataRange As Excel.Range
                Dim strRange As String
                shDataRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                strRange = shDataRange.Address(System.Type.Missing, System.Type.Missing, Excel.XlReferenceStyle.xlA1, System.Type.Missing, System.Type.Missing)

                ' Sort fields are cleared first because a sheet's Sort object keeps fields from
                ' earlier sorts. Keys apply in the order added: B, then A, then the Debit column,
                ' all ascending. Header=xlYes keeps row 1 out of the sort. Any failure abandons
                ' the sort silently.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetName).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & RowCountNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RowCountNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(strCell & "2:" & strCell & RowCountNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheetName).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range(strRange))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            '------------------------  For Report List
            Globals.ThisAddIn.Application.ActiveSheet.Columns(2).NumberFormat = "dd-MM-yyyy"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            ' Saves the workbook before the filtered sort. It is saved again in the IS Optional
            ' step when that step runs.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Dim LastRowNumber As Integer
            LastRowNumber = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                Try
                    ' With A1 selected, this call toggles an AutoFilter on the data. Field 4 then
                    ' keeps only rows whose fourth column equals "Credit Note" or "Purchase", and
                    ' the filter's sort orders them by B, D and E ascending, then G descending.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.AutoFilter(Field:=4, Criteria1:="=Credit Note", Operator:=Excel.XlAutoFilterOperator.xlOr, Criteria2:="=Purchase")

                    Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & LastRowNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                    Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & LastRowNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                    Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRowNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                    Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & LastRowNumber), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)


                    With Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With

                Catch ex As Exception
                End Try
            Finally
                ' Runs whether or not the filtered sort succeeded. It clears the filter's sort
                ' fields, shows all rows again and toggles the AutoFilter off. Errors here are not
                ' caught locally, so they reach the outer handler.
                Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.AutoFilter.Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End Try

            '------------------- For IS Optional Column 

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Try
                ' The checkbox can only set the flag to True, so a True value set before this call
                ' also adds the column. The flag is reset to False on every path afterwards.
                If Chk_ISOptional.Checked = True Then
                    GlobalVariable1.IsOptionalValue = True
                End If
                If GlobalVariable1.IsOptionalValue = True Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    ' Both counts are taken before the new header is written. LastColumnNumber + 1
                    ' is therefore the first empty column, and LastRowNo is the last data row.
                    Dim LastColumnNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim LastRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColumnNumber + 1).Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        ' Find locates the new header in row 1. Its address goes through
                        ' GlobalVariable1.REMOVEALPHA, and the result is used as the column letter
                        ' in the ranges that follow.
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt _
                            :=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:= _
                            False, SearchFormat:=False).Select()
                        Dim TitleCell As String = Globals.ThisAddIn.Application.Selection.Address
                        TitleCell = GlobalVariable1.REMOVEALPHA(TitleCell)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(TitleCell & "2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(TitleCell & ":" & TitleCell).EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(TitleCell & "2").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(TitleCell & "2").Select()
                        ' AutoFill copies the "Yes" in row 2 down to LastRowNo, so each data row
                        ' gets the same value.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(TitleCell & "2:" & TitleCell & LastRowNo))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(TitleCell & "2:" & TitleCell & LastRowNo).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
                GlobalVariable1.IsOptionalValue = False
            Catch ex As Exception
                GlobalVariable1.IsOptionalValue = False
            End Try

            GlobalVariable1.EndPrb()

        Catch ex As Exception
            GlobalVariable1.EndPrb()
            ' Throw with no argument rethrows the original exception with its stack trace, after
            ' the progress display has been ended.
            Throw
        End Try
    End Sub
End Class
