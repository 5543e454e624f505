Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports Microsoft.Office.Core
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

#Region "APPEND /past workbooks"

#Region "APPEND_Selected_RCT&PYMT_from_Past_Workbooks"

    ''' <summary>
    ''' Merges the ledger sheets named in Ary_PaymentAndReceiptShtNames into one new sheet
    ''' placed after the first of them. Each block is tagged in column A with its sheet name.
    ''' A failed merge ends the routine; errors in each later step are swallowed and the
    ''' following steps still run.
    ''' </summary>
    Private Sub AppendFiles_UsingMacro4Receipt()
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString()).Select()
        Dim templateSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        ''Selected rct & pymt cells' storage
        Ary_SelectedCells.Clear()

        Try
            ' Add a new sheet in the active workbook after the template sheet...
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(templateSheetName))
            Dim SheetName As String = "CashRctGr10000"
            Dim newSheetName As String = GlobalVariable1.ListOfSheetNames(SheetName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = newSheetName

            ' Goto CorrLedger name col & enter name...(to enter correct ledger name)
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"

            'Step 1 - Create an ArrayList to store your file names
            Dim files As New ArrayList()
            ' Add the file paths to the ArrayList...()
            files.Add(templateSheetName & "$")

            ' Index 0 is the template and is already in the list; list order sets the order of
            ' the pasted blocks.
            For i As Integer = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If i = 0 Then
                Else
                    files.Add(Ary_PaymentAndReceiptShtNames(i).ToString())
                End If
            Next

            'Step 2 - Loop through each file in the ArrayList
            Dim selectedCellRowCount As Integer = 0
            For i As Integer = 0 To files.Count - 1
                Dim file As String = files(i).ToString()
                file = file.Replace("$", "")

                ' Select the sheet with no.
                Globals.ThisAddIn.Application.Sheets(file).Select()

                ' Find the address of the last column and row in the used range of the worksheet
                Dim lastColumnAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address()
                ' A used range address such as "$A$1:$K$250" gives "K250" as the bottom-right
                ' cell. A one-cell used range has no ":", so its one cell is both corners.
                Dim ary() As String = lastColumnAddress.Split(":")
                If ary.Length = 1 Then ary = New String() {ary(0), ary(0)}
                ary(1) = ary(1).Replace("$", "")

                ' Only the first sheet keeps row 1, so the merged sheet has a single header
                ' row.
                If i = 0 Then
                    ' Select the range of cells to copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & ary(1) & "").Select()
                Else
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    ' Select the range of cells to copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ary(1) & "").Select()
                End If


                ' Copy the selected range to the clipboard
                Globals.ThisAddIn.Application.Selection.Copy()

                ' Select the new sheet to paste the cells into it
                Globals.ThisAddIn.Application.Sheets(newSheetName).Select()

                ' Select the range of cells to paste the copied cells
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & selectedCellRowCount + 1).Select()

                ' Paste the copied cells into the new sheet
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ''Store selected cell in an ary for filling color later
                If i = 0 Then
                    ' The first block brings its header into row 1, so its first data row is
                    ' one lower. Example: with a count of 0, the name goes in A2.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & selectedCellRowCount + 2).Select()
                    Ary_SelectedCells.Add("A" & selectedCellRowCount + 2 & "")
                Else
                    ' Later blocks are pasted without a header, so their first data row is the
                    ' paste row itself. Example: if the sheet ends at row 50, the name goes in
                    ' A51.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & selectedCellRowCount + 1).Select()
                    Ary_SelectedCells.Add("A" & selectedCellRowCount + 1 & "")
                End If
                ' Rest CorrLedgerName col cell & enter ledger name
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = file

                ''Update selectedCellRowCount
                selectedCellRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                ' Unselect and select cell A1 on the copied sheet (for proper formatting)
                Try
                    Globals.ThisAddIn.Application.Sheets(file).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next

            ''********************************************************* set Format of hyperlinks cell as original **********************************************************
            Try
                Dim selectedRowAddress As String = Nothing
                Dim cleanedRowAddress As String = Nothing
                Dim selectedColumnNo As Integer = 1
                Dim SelectedRowNo As Integer = selectedCellRowCount

                Dim ColumnsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                selectedRowAddress = "CorrLedgerName"
                cleanedRowAddress = Regex.Replace(selectedRowAddress, "[^A-Za-z0-9_]", "")

                ''Selected Column's xlCellTypeConstants cell's address
                Dim selectedColumnRange1 As Object = Globals.ThisAddIn.Application.Worksheets(newSheetName).Select() ''sht..
                ' Starts at row 3 because row 1 is the header and A2 already holds the first
                ' ledger name.
                Dim selectedColumnRange As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, selectedColumnNo), Globals.ThisAddIn.Application.Cells(SelectedRowNo, selectedColumnNo))
                selectedColumnRange1 = Nothing
                selectedColumnRange.Select()
                ''get selected cells format so that can again same when clear it's value
                Dim selectedCellFormat As String = Nothing
                selectedCellFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                ''Clear the blank cells in selected col-no
                Dim selectedCellValueDetail As String = Nothing
                Try
                    For Each selectedObj As Microsoft.Office.Interop.Excel.Range In selectedColumnRange
                        selectedCellValueDetail = selectedObj.Value
                        If selectedCellValueDetail = "" Then
                            selectedObj.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try

                ''get last source input data row number----------------------------------------------
                Dim SourceSheetDataLastRowNo As Integer = 1
                selectedColumnRange.Select()
                Try
                    For Each selectedObj As Microsoft.Office.Interop.Excel.Range In selectedColumnRange
                        selectedCellValueDetail = selectedObj.Value
                        If selectedCellValueDetail = "" Then
                            ' An address such as "$A$7" splits on "$" into "", "A" and "7", so
                            ' index 2 is the row number. If no blank is found the start stays
                            ' at row 1, and SpecialCells below then raises, which is caught.
                            SourceSheetDataLastRowNo = Split(selectedObj.Address(), "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try

                ''Set data by from below blank cell to down in the selected column..
                Dim selectedColumnRange2 As Object = Globals.ThisAddIn.Application.Worksheets(newSheetName).Select() ''sht..
                Dim selectedColumnRangeWithOneRowDown As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(SourceSheetDataLastRowNo, selectedColumnNo), Globals.ThisAddIn.Application.Cells(SelectedRowNo, selectedColumnNo))
                selectedColumnRange2 = Nothing
                selectedColumnRangeWithOneRowDown.Select()

                Try
                    ''Delete the selected cells & Copy above cell value and pasted in this cell
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select() ' Select the blank cells in the selected range
                    Globals.ThisAddIn.Application.Selection.ClearContents() ' Clear the contents of the selected cells
                    ' Each former blank copies the cell above it, so every row below a block's
                    ' first row gets that block's ledger name. Example: a name in A51 fills
                    ' A52 to the end of that block.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C" ' Fill the selected cells with a formula
                    ' Turns the fill-down formulas into plain values; the row deletions
                    ' further down would otherwise leave these relative references pointing at
                    ' removed rows.
                    selectedColumnRangeWithOneRowDown.Value = selectedColumnRangeWithOneRowDown.Value ' Convert the selected cells to values

                    ''Set orignal numberFormat to all the column cell(from blank cell to bottom)
                    Globals.ThisAddIn.Application.Selection.NumberFormat = selectedCellFormat

                    ''to unselect selected range 
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ''*******************************************************************************************************************************************************

            ''*********************************************************************** set addr col formula **********************************************************
            Try
                ' Gives column A the formats of column B, for the data rows and then for the
                ' header.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & selectedCellRowCount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats,
                                      Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats,
                                  Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            ''Fill color in CorrLedgerName col
            Try
                ' These addresses were recorded at paste time. The fill must run before any
                ' row or column is deleted, or it would mark the wrong cells.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim valueDetail1 As String = Ary_SelectedCells(i).ToString()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & valueDetail1 & "").Select()

                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                        .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception

            End Try

            ''unSelect
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            ' Every step after this Try acts on whichever sheet is active, so this block must
            ' end with the merged sheet active.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            Exit Sub
        End Try
        ''***********************************************************************************************************************************************************

        ''Change A2 row's all row text alignment topLeft & auto filter
        Try
            Dim endRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & endRowNo & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            ''auto filter 
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        ''Delete col H (if contain vr-no)
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The columns are already shifted one place right by the inserted column A, so
            ' this removes source column G. Afterwards H holds the former column I, and every
            ' "-" in it is removed.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="",
                                     LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                                     SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        ''Reset 
        Try
            Dim usedRangeRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & usedRangeRowCount & "").Select()
            ' Rows 2 onward are selected before the filter is applied; deleting them removes
            ' only the visible rows, which here are those with a value in column G (Credit): a
            ' cash receipt is the cash ledger's debit. Field numbers count from A within A1:H,
            ' after column H was removed.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & usedRangeRowCount & "").AutoFilter(Field:=7, Criteria1:="<>", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

            Dim usedRangeRowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & usedRangeRowCount1 & "").Select()
            ' Rows whose column F is under 10000 are deleted, so the rows kept have F of at
            ' least 10000.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & usedRangeRowCount1 & "").AutoFilter(Field:=6, Criteria1:="<10000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

        Catch ex As Exception

        End Try

        Try
            CheckRecordsAvailableOrNot() '' Check records available in selected acYr & month
        Catch ex As Exception

        End Try

        ' Stores the name of whichever sheet is active; after a full run that is the merged
        ' sheet.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

    End Sub
#End Region
#End Region
End Class
