' Builds a debtor follow-up report sheet in the active Excel workbook from rows already loaded on
' the sheet named by CurrentSheetName. A new sheet is added and named, then a pivot table groups
' the source by Parent and Name and sums opening and closing balances. Beside the pivot, VLOOKUP
' formulas pull ten contact columns from the ExternalData_1 range on the source sheet. Those
' formulas are then frozen as values and zeros and #N/A are blanked. Headers, formatting and a
' two-row stamp are written last. CurrentSheetName and TotRCnt must be set before the call, and
' nearly every step acts on ActiveSheet or Selection, so the order of the Select calls matters.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports System.Net.Http
Imports Newtonsoft.Json

Partial Public Class Frm_DebtorFollowUp
    Inherits System.Windows.Forms.Form


#Region "DebtorFollowUp Report Format Dynamic"

    ''' <summary>
    ''' Creates the report in one pass and returns nothing. The sheet name it ends up with is kept
    ''' in DebReportShtName. A failure before the first Try around ReadLastEnteredDate propagates to
    ''' the caller and leaves a partly built sheet.
    ''' </summary>
    Private Sub CreateDebtorFollowUpInReportFormat()

        ' The second argument of Worksheets.Add is After, so the new sheet goes right after the
        ' currently active sheet and becomes the active sheet, which every later ActiveSheet
        ' reference relies on.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing,
                                                                     Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name),
                                                                     Type.Missing,
                                                                     Type.Missing)
        ' Renaming throws if a sheet with this name already exists, for example on a second run.
        ' In that case the name returned by ListOfSheetNames for the same base name is used
        ' instead.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + "DebtorFollowUpReport" 'Change the sheet name
        Catch ex As Exception
            Dim Shtname As String = ListOfSheetNames("Mst_" + "DebtorFollowUpReport")
            Globals.ThisAddIn.Application.ActiveSheet.Name = Shtname
        End Try

        'Find sheet name 
        DebReportShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        'Now create the pivot table
        Dim pvtCache As Excel.PivotCache = Globals.ThisAddIn.Application.ActiveWorkbook.PivotCaches().Create(SourceType:=Excel.XlPivotTableSourceType.xlDatabase, SourceData:=CurrentSheetName + "!R1C1:R" & TotRCnt & "C14", Version:=8)
        ' The pivot source is A1 through column 14 (N) down to row TotRCnt of the source sheet, so
        ' TotRCnt must count the header row. For example, TotRCnt = 120 gives R1C1:R120C14, which
        ' is a header plus 119 records. The table starts at A3, which leaves rows 1 and 2 free for
        ' the date stamp written below.
        Dim pvtTable As Excel.PivotTable = pvtCache.CreatePivotTable(TableDestination:=DebReportShtName + "!R3C1", TableName:="DebFolowUp", DefaultVersion:=8)

        'Select sheet
        Globals.ThisAddIn.Application.Sheets("" + DebReportShtName + "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Select()


        ' The table is looked up again by its name DebFolowUp, so that name must stay identical to
        ' the TableName given at creation.
        With Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp")
            .ColumnGrand = True
            .HasAutoFormat = True
            .DisplayErrorString = False
            .DisplayNullString = True
            .EnableDrilldown = True
            .ErrorString = ""
            .MergeLabels = False
            .NullString = ""
            .PageFieldOrder = 2
            .PageFieldWrapCount = 0
            .PreserveFormatting = True
            .RowGrand = True
            .SaveData = True
            .PrintTitles = False
            .RepeatItemsOnEachPrintedPage = True
            .TotalsAnnotation = False
            .CompactRowIndent = 1
            .InGridDropZones = False
            .DisplayFieldCaptions = True
            .DisplayMemberPropertyTooltips = False
            .DisplayContextTooltips = True
            .ShowDrillIndicators = True
            .PrintDrillIndicators = False
            .AllowMultipleFilters = False
            .SortUsingCustomLists = True
            .FieldListSortAscending = False
            .ShowValuesRow = False
            .CalculatedMembersInFilters = False
            ' With the compact row layout, both row fields share column A. This places the two
            ' sums in columns B and C and leaves column D onward free for the lookup columns.
            .RowAxisLayout(Excel.XlLayoutRowType.xlCompactRow)
        End With


        With Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").PivotCache
            .RefreshOnFileOpen = False
            .MissingItemsLimit = Excel.XlPivotTableMissingItems.xlMissingItemsDefault
        End With

        Globals.ThisAddIn.Application.ActiveWorkbook.ShowPivotTableFieldList = False

        ' Repeats outer item labels on every row where the layout allows it.
        Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").RepeatAllLabels(
            Excel.XlPivotFieldRepeatLabels.xlRepeatLabels)

        ' Row Labels
        With Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").PivotFields("Parent")
            ' Parent is the outer grouping and Name the inner one, so each Parent label appears
            ' above its debtors in column A.
            .Orientation = Excel.XlPivotFieldOrientation.xlRowField
            .Position = 1
        End With

        With Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").PivotFields("Name")
            .Orientation = Excel.XlPivotFieldOrientation.xlRowField
            .Position = 2
        End With

        ' data fields
        Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").AddDataField(Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").PivotFields("OpeningBalance"), "Sum of OpeningBalance", Excel.XlConsolidationFunction.xlSum)
        ' The data fields are added in this order, so the opening-balance sums come before the
        ' closing-balance sums.
        Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").AddDataField(Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp").PivotFields("ClosingBalance"), "Sum of ClosingBalance", Excel.XlConsolidationFunction.xlSum)

        'Now apply formulas in pivot table
        Globals.ThisAddIn.Application.ActiveSheet.Range("D5").Select()
        ' RC[-3] from column D is column A of the same row, which is the pivot label. The lookup
        ' returns column 5 of ExternalData_1 with an exact match (last argument 0). Each following
        ' column lowers the offset by one, so every formula still keys on column A, and it raises
        ' the table column by one: E uses 6 and M uses 14.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," + CurrentSheetName + "!ExternalData_1,5,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("E5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," + CurrentSheetName + "!ExternalData_1,6,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," + CurrentSheetName + "!ExternalData_1,7,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("G5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," + CurrentSheetName + "!ExternalData_1,8,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("H5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-7]," + CurrentSheetName + "!ExternalData_1,9,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("I5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-8]," + CurrentSheetName + "!ExternalData_1,10,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("J5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-9]," + CurrentSheetName + "!ExternalData_1,11,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("K5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-10]," + CurrentSheetName + "!ExternalData_1,12,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("L5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-11]," + CurrentSheetName + "!ExternalData_1,13,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("M5").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-12]," + CurrentSheetName + "!ExternalData_1,14,0)"

        ' AutoFill copies the row-5 formulas downward. Because the references are relative, each
        ' row looks up its own column A label. For example, a pivot starting at row 3 with 60 rows
        ' ends at row 62, giving D5:M62. With only 20 rows it ends at 22, and Max raises the range
        ' to D5:M45.
        Globals.ThisAddIn.Application.ActiveSheet.Range("D5:M5").Select()
        ' Lookups are filled down to the last pivot row, or to row 45 if the pivot is shorter.
        Dim lastPivotRow As Integer = Max(45, pvtTable.TableRange1.Row + pvtTable.TableRange1.Rows.Count - 1)
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D5:M" & lastPivotRow))

        ' Copying the filled block and pasting values onto itself replaces the formulas with their
        ' results. This way the report no longer depends on the source sheet or its named range.
        Globals.ThisAddIn.Application.ActiveSheet.Range("D5:M" & lastPivotRow).Select()
        Globals.ThisAddIn.Application.Selection.Copy
        Globals.ThisAddIn.Application.ActiveSheet.Range("D5").Select()

        ' Pasting at D5 with a block on the clipboard leaves the whole pasted block selected,
        ' which is what the Replace calls below act on.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

        ' After the paste, the selection is the pasted block, so both replacements below act only
        ' on the filled lookup block. LookAt whole means only a cell equal to exactly 0 is cleared, such as an
        ' empty source field returned by VLOOKUP; 1000 stays. #N/A marks a debtor not found in the
        ' lookup table.
        Globals.ThisAddIn.Application.CutCopyMode = False 'Delete copy 

        'Replace 0 and #N/A with Nothing
        Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


        'Now apply the master columns in the pivot table
        Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
        ' In compact layout, this sets the caption shown in the column A header cell.
        With Globals.ThisAddIn.Application.ActiveSheet.PivotTables("DebFolowUp")
            .CompactLayoutRowHeader = "Name"
        End With


        ' The headers in D3:M3 must stay in the same order as the lookup columns 5 to 14 above.
        ' For example, CurrencyName labels the values from table column 5 and Website those from
        ' column 14.
        Globals.ThisAddIn.Application.ActiveSheet.Range("D3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CurrencyName" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("E3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ContactPerson" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("F3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PhoneNumber" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "MobileNumber" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ISDCode" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("I3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Country" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("J3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Address" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("K3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "EmailID" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("L3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "EmailCC" 'static

        Globals.ThisAddIn.Application.ActiveSheet.Range("M3").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Website" 'static

        'Now copy the Master header to the other columns 
        Globals.ThisAddIn.Application.ActiveSheet.Range("C3").Select()
        ' C3 holds a pivot-generated header. Only its formats are pasted onto D3:M3, so the added
        ' headers look like the pivot's own headers without copying its text.
        Globals.ThisAddIn.Application.Selection.Copy
        Globals.ThisAddIn.Application.ActiveSheet.Range("D3:M3").Select()
        'paste special format only
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        'Delete copy 
        Globals.ThisAddIn.Application.CutCopyMode = False 'Delete copy 

        'Auto fit for all cells
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()


        'Align header
        Globals.ThisAddIn.Application.ActiveSheet.Range("D3:M3").Select()
        ' Applies to D3:M3, which is still selected from the line above.
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'center
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With


        ' AutoFilter is applied while D3:M3 is the selection, so the filter is based on that
        ' header row.
        Globals.ThisAddIn.Application.Selection.AutoFilter() 'To apply auto filter
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

        Try
            ' Any error from ReadLastEnteredDate is ignored. In that case LastEnteredDate keeps
            ' whatever value it held before, and that value is written to B2.
            ReadLastEnteredDate()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Task Performed Date"

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Last Entered Tally Date"


        'B Value
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        ' NOW() is entered here and then turned into a fixed value by the paste below, so B1
        ' records the run time instead of changing on every recalculation.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=NOW()"

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' LastEnteredDate is entered as cell text, so Excel parses it. The m/d/yyyy format only
        ' shows as a date if that parse produced a date value.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "" + LastEnteredDate + ""
        Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.Selection.Copy
        ' Pastes values onto B1 itself, which is the step that freezes the timestamp.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        'Delete copy 
        Globals.ThisAddIn.Application.CutCopyMode = False 'Delete copy 

        'Formatting
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:B2").Select()
        ' Bolds both the labels in column A and their values in column B for rows 1 and 2.
        Globals.ThisAddIn.Application.Selection.Font.Bold = True

        Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B2").Select()
        With Globals.ThisAddIn.Application.Selection
            ' Right-aligns the two stamp values so they line up against the edge of column B.
            .HorizontalAlignment = Excel.Constants.xlRight  'align text to right side
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


        ' Errors during the column formatting are ignored, so the report is left as built even if
        ' one of these steps fails.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("I2:M2").Select()
            Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' In compact layout, column C holds the closing-balance sums, and the Comma style
            ' gives them thousands separators.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma" ' style number to in comma style 
            ' Ends with A1 selected, so the sheet opens at the stamp rows.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

    End Sub

#End Region


End Class
