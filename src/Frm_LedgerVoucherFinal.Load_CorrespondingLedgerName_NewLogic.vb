' Builds a "Det_" copy of the active voucher sheet that has one amount column for each distinct
' ledger name in column C. The copy gets a signed Gross Total in column I, made from columns F and
' G. The distinct column C names are then extracted on a temporary sheet, sorted and laid across
' row 1 from column J. The rows are filtered to one name at a time, and the ledger columns not
' headed by that name are cleared. Helper columns are then dropped and the amounts formatted.
' Every step acts on the Excel selection and active sheet, so the order of Select calls decides
' which cells each command touches.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits Form

    ''' <summary>
    ''' Expects the voucher sheet to be active with its data starting at A1; on return the detail
    ''' copy is the active sheet.
    ''' </summary>
    Private Sub Load_CorrespondingLedgerName_NewLogic()

        Dim StrNewName As String

        Try
            StrNewName = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' If copying fails, the routine stops. If renaming fails, e.g. when "Det_" plus the
            ' name exceeds 31 characters or already exists, the error is ignored and the rest
            ' runs on the copy.
            Globals.ThisAddIn.Application.Sheets(StrNewName).Select()
            Globals.ThisAddIn.Application.Sheets(StrNewName).Copy(After:=
                Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Det_" & StrNewName
        Catch ex As Exception
        End Try


        Dim LastRowNo As Object


        ' UsedRange row count is used as the last data row, which holds only when the used range
        ' starts in row 1. It is taken before any column is inserted and reused for the autofill
        ' and every filter range below.
        LastRowNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Gross Total"
        Globals.ThisAddIn.Application.Range("I2").Select()
        ' In R1C1 terms RC[-3] is column F and RC[-2] is column G of the same row. A non-empty F
        ' gets a leading minus, the texts are joined, and *(1) turns the result into a number:
        ' F=100 with G blank gives "-100", then -100; F blank with G=250 gives 250.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(IF(RC[-3],""-"","""")," & "RC[-3],RC[-2])*(1)"
        Globals.ThisAddIn.Application.Range("I2").Select()
        Try
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & LastRowNo & ""))
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.Range("I2:I" & LastRowNo & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()

        ' Pasting the block onto itself as values replaces the formulas with their results, so
        ' deleting F and G later cannot turn Gross Total into reference errors.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks _
        :=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.Range("I2").Select()



        ' The workbook is saved with the detail copy before any filtering, and its full path is
        ' kept in GlobalVariable1.s.
        GlobalVariable1.GFName = "LedgerVoucher"

        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

        ' sheetName keeps the detail sheet so it can be selected again after the temporary list
        ' sheet has been active.
        Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name


        Dim ActCOunt As Integer

        ' Alerts stay off so that deleting the temporary sheet raises no prompt. The earlier value
        ' is put back at the end, after the main block's errors are caught.
        Dim PrevDisplayAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ActCOunt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:C" & ActCOunt).Select()

            ' An in-place unique AdvancedFilter on C1:C hides each row whose column C value
            ' repeats an earlier one, leaving the header and one visible row per name. If it
            ' fails, the error is ignored and all rows stay visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & ActCOunt).AdvancedFilter(Action:=XlFilterAction.xlFilterInPlace,
        Unique:=True)
        Catch ex As Exception

        End Try


        Try
            Dim SheetsName1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim SheetNme11 As String = SheetsName1.Replace("$", "")
            SheetNme11 += "_EC"
            If SheetNme11.Length > 31 Then
                SheetNme11 = "ExtractVisibleCells"
            End If
            SheetNme11 = GlobalVariable1.ListOfSheetNames(SheetNme11)
            ' Only the visible rows are copied, so the new sheet receives one row per distinct
            ' column C value.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(XlCellType.xlCellTypeVisible).Copy()
            Try
                ' Add with the After argument places the new sheet right after the detail sheet
                ' and makes it active, so Paste lands there.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SheetsName1))
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:I").EntireColumn.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:B").EntireColumn.Delete()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try
                Dim LastRow As Integer
                Dim SortSheetName As String

                LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                SortSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Old sort fields are cleared so the sort uses only column A, ascending, with row
                ' 1 kept as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields.Clear()


                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort.SortFields
                    .Add(Key:=Globals.ThisAddIn.Application.Range("A1"), SortOn:=XlSortOn.xlSortOnValues,
                    Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                End With

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SortSheetName).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:A" & LastRow))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        GlobalVariable1.STartProgressBar()
        Dim sheetNme As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim ShtCount As Object
        ShtCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' The list is refilled from row 1, so its first entry is the extracted column's header and
        ' the rest are the sorted distinct names.
        Ary_DuplicatesLedgerName.Clear()
        For I = 1 To ShtCount
            Dim DupLedName As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(I, 1).Value
            Ary_DuplicatesLedgerName.Add(DupLedName)
        Next

        ' A2 downward is pasted with Transpose, so the names, without the header, run across row 1
        ' of the detail sheet from J in sorted order.
        Globals.ThisAddIn.Application.Range("A2:A" & ShtCount & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.Sheets(sheetName).Select()
        Globals.ThisAddIn.Application.Range("J1").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                               SkipBlanks:=False, Transpose:=True)
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' The temporary list sheet is deleted with no prompt because alerts are off.
        Globals.ThisAddIn.Application.Sheets(sheetNme).Delete()
        Globals.ThisAddIn.Application.Sheets(sheetName).Select()
        Dim FullAddress As Object
        Dim SplitAddress() As String
        Dim RemoveinLetter As String
        ' UsedRange.Address has the form "$A$1:$X$n". The part after the colon goes to
        ' REMOVEALPHA, and the result is used below as the last column in addresses such as "J:"
        ' plus it.
        FullAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

        SplitAddress = FullAddress.Split(":")
        RemoveinLetter = GlobalVariable1.REMOVEALPHA(SplitAddress(1))

        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        ' One copied column pasted onto a one-row area from J to the last column is repeated in
        ' each of those columns, so every ledger column starts with the full Gross Total values.
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & RemoveinLetter & "2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                               SkipBlanks:=False, Transpose:=False)


        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:" & RemoveinLetter & "").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Try
            Globals.ThisAddIn.Application.Range("C1").Select()
            ' AutoFilter with no arguments switches a filter on for the data region; the same call
            ' after the loop switches it off again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Dim ArySize As Object
            ' For each name, the rows are filtered to those whose column C equals it. Then every
            ' column from J rightward whose row-1 header differs is cleared and its header written
            ' back. Index 0 holds the extracted header text, so that text is looked up in row 1
            ' too.
            For a = 0 To Ary_DuplicatesLedgerName.Count - 1
                Dim FilterLedgerName As String = Ary_DuplicatesLedgerName(a).ToString
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' If the name is not in row 1, Find returns Nothing and that name is skipped.
                Dim FoundHead As Object = Globals.ThisAddIn.Application.Selection.Find(What:=FilterLedgerName, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                               :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
                               SearchFormat:=False)
                If FoundHead Is Nothing Then Continue For
                FoundHead.Select()
                Dim StrHead As Object = Globals.ThisAddIn.Application.Selection.Address
                StrHead = GlobalVariable1.REMOVEALPHA(StrHead)
                ' Field 3 is column C. LastRowNo still matches the copy, since no rows have been
                ' added or removed.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & RemoveinLetter & "$" & LastRowNo & "").AutoFilter(Field:=3, Criteria1:=FilterLedgerName)


                Try


                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    ArySize = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                    For ColVis = ArySize To 10 Step -1
                        Dim SheetValue As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColVis).Value


                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColVis).Value = FilterLedgerName Then

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColVis).Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            ' ClearContents also wipes the row-1 header, so the value read before
                            ' clearing is written back.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColVis).Value = SheetValue
                        End If

                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = False
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Constants.xlContext
                        .MergeCells = False
                    End With
                Catch ex As Exception

                End Try

            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & RemoveinLetter & "" & LastRowNo & "").Select()
                ' ReversePolarity is called while J2 through the last column and LastRowNo is
                ' selected, the block of per-ledger amounts; any error is ignored.
                ReversePolarity()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


            ' Deleting C shifts everything left by one, so E:F in the second call are the columns
            ' that were F and G, the Gross Total inputs. Gross Total, now values, ends up in F.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Delete()
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' NumberAsText is an application-wide error-checking option, so numbers stored as text
            ' stop being flagged in all open workbooks, not only this one.
            Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()

            ' From F, End(xlToRight) follows row 1 across Gross Total and the ledger columns up to
            ' the first empty header; those columns get right alignment and the Comma style.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With


            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' EndProgressBar is called both here and in the catch, so the bar is closed whether
            ' the block finishes or throws.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = PrevDisplayAlerts

    End Sub
End Class
