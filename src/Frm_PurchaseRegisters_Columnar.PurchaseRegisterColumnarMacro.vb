' Turns the active worksheet's voucher data into a columnar purchase register. It builds a pivot
' table on a new sheet from the source's used range, with date, ledger, voucher type and voucher
' number as rows and each corresponding ledger as its own column. It copies the pivot onto a third
' sheet as plain values with the pivot's formatting, then styles the header row and deletes the
' rows whose fourth column is blank. Finally it calls FillFromAbove and reformats the last row.
' The sheet names are kept in the class fields ASheetName, PSheetName and ResultShtName, and every
' later step relies on which sheet Excel has active.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Http
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Tools.Applications
Imports WINCER_Tab

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form


    Private Sub PurchaseRegisterColumnarMacro()
        ' The source name must be read before any sheet is added, because each Sheets.Add makes
        ' the new sheet the active one.
        ASheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Dim lastRow As Microsoft.Office.Interop.Excel.Range
            Dim PT As String = Nothing
            Dim PST As String = Nothing
            Try
                ' Both branches set the same pivot sheet and table names; only PT differs, holding
                ' the first 25 characters when the source name is longer than 28.
                If ASheetName.Length > 28 Then
                    PT = ASheetName.Substring(0, 25)
                    PSheetName = "PT_PurchaseReg"
                    PST = "PurchaseReg_PT"
                Else
                    PSheetName = "PT_PurchaseReg"
                    PST = "PurchaseReg_PT"
                End If
            Catch ex As Exception

            End Try
            ' Alerts stay off while sheets are added and renamed, and are turned back on once
            ' naming is done.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(ASheetName))
            Try
                PSheetName = PSheetName

                ' Excel rejects a sheet name already in the workbook, so a second run lands in the
                ' Catch. The fallback appends the current second, for example "PT_PurchaseReg_37".
                Globals.ThisAddIn.Application.ActiveSheet.Name = PSheetName
            Catch ex As Exception
                PSheetName = PSheetName & "_" & Now.Second
                Globals.ThisAddIn.Application.ActiveSheet.Name = PSheetName
            End Try
            Globals.ThisAddIn.Application.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.Sheets(ASheetName).Activate()
            ' The source sheet's whole used range, header row included, becomes the pivot source,
            ' so its headers must match the field names used below.
            lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange

            Globals.ThisAddIn.Application.Sheets(PSheetName).Activate()

            ' The pivot is placed at A1 of the new sheet, which is why the copied block later
            ' starts at A1.
            Globals.ThisAddIn.Application.ActiveWorkbook.PivotCaches().Create(SourceType:=Microsoft.Office.Interop.Excel.XlPivotTableSourceType.xlDatabase,
                                                                        SourceData:=lastRow).CreatePivotTable(TableDestination:=Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1),
                                                                                                              TableName:=PST)
            ' Row positions 1 to 4 fix the left-to-right column order in tabular layout: Date,
            ' LedgerName, VchType, VchNumber. VchNumber therefore ends up in column 4, which the
            ' blank filter below depends on.
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("Date")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlRowField
                .Position = 1
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("LedgerName")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlRowField
                .Position = 2
            End With
            ' Making CorrLedgerName a column field spreads each corresponding ledger into its own
            ' amount column, which is what gives the register its columnar form.
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("CorrLedgerName")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlColumnField
                .Position = 1
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("VchType")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlRowField
                .Position = 3
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("VchNumber")
                .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlRowField
                .Position = 4
            End With
            Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).AddDataField(Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).PivotFields("NetAmount"), "Sum of NetAmount", Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum)
            ' Tabular layout puts every row field in its own sheet column instead of nesting them
            ' in one compact column.
            Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PST).RowAxisLayout(XlLayoutRowType.xlTabularRow)
            Try

                Dim rng As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(rng).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveWindow.ScrollWorkbookTabs(, Constants.xlBoth)

                ' The new sheet becomes active with its selection at A1, so the pastes below land
                ' there.
                Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(PSheetName))
                Dim lastRowX As Integer
                Dim lastColumn As String
                Try
                    ResultShtName = "PurchaseReg_Columnar"
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ResultShtName
                Catch ex As Exception
                    ResultShtName = "PurchaseReg_Columnar_" & Now.Second
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ResultShtName
                End Try


                ' Pasting everything first brings over the pivot's formatting. The values-only
                ' paste then replaces the formulas and pivot links with static values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAllUsingSourceTheme, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' The copy mode is cleared before the delete, which shifts the remaining rows up
                ' so the field header row becomes row 1.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                ' This row count equals the last row number only because the used range starts at
                ' row 1.
                lastRowX = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                lastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' For an address such as "$A$1:$H$120", this keeps "$H$120", strips it to "H120"
                ' and hands it to REMOVEALPHA. That result becomes the column part of the filter
                ' range built below.
                lastColumn = Split(lastColumn, ":")(1)
                lastColumn = lastColumn.Replace("$", "")
                lastColumn = REMOVEALPHA(lastColumn)
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    ' Only the cells from A1 up to the first blank cell on the right are selected,
                    ' so a gap in the header row would stop the styling there.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    ' Change font to bold
                    With Globals.ThisAddIn.Application.Selection.Font
                        .Bold = True
                    End With

                    ' Change interior color to yellow
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Constants.xlBoth
                        .PatternColorIndex = Constants.xlAutomatic
                        .Color = RGB(255, 255, 0) ' Yellow color
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With

                    ' Change alignment
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Constants.xlCenter ' Align center
                        .VerticalAlignment = Constants.xlBottom ' Align bottom
                        .WrapText = False ' Wrap text
                        .Orientation = 0 ' Orientation
                        .AddIndent = False ' Add indent
                        .IndentLevel = 0 ' Indent level
                        .ShrinkToFit = False ' Shrink to fit
                        .ReadingOrder = Constants.xlContext ' Reading order
                        .MergeCells = False ' Merge cells
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' The row selection is made before filtering and stops one row short of the
                    ' last row, which is kept out of the delete. With lastRowX = 120, rows 2 to
                    ' 119 are selected.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRowX - 1 & "").Select()
                    ' The filter keeps visible only the rows whose fourth column is empty.
                    ' Deleting whole rows while the filter is on removes only those visible rows,
                    ' and ShowAllData then brings the rest back.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & lastColumn & "$" & lastRowX & "").AutoFilter(Field:=4, Criteria1:="=")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Tab color index 33 marks the result sheet within Excel's color palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()


            Catch ex As Exception

            End Try
            ' FillFromAbove works on whatever sheet is active, which is normally the result sheet.
            ' Its own Try means a failure there does not skip the last-row formatting below.
            Try
                FillFromAbove()
            Catch ex As Exception

            End Try
            Try
                Dim lastRow1 As Integer
                ' The last used row is taken to be the final total line, again assuming the used
                ' range begins at row 1.
                lastRow1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow1 & "").Select()
                ' Change font to bold
                With Globals.ThisAddIn.Application.Selection.Font
                    .Bold = True
                End With

                ' Change interior color to yellow
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Constants.xlBoth
                    .PatternColorIndex = Constants.xlAutomatic
                    .Color = RGB(255, 255, 0) ' Yellow color
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                ' Change alignment
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow1 & "").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Constants.xlCenter ' Align center
                    .VerticalAlignment = Constants.xlBottom ' Align bottom
                    .WrapText = False ' Wrap text
                    .Orientation = 0 ' Orientation
                    .AddIndent = False ' Add indent
                    .IndentLevel = 0 ' Indent level
                    .ShrinkToFit = False ' Shrink to fit
                    .ReadingOrder = Constants.xlContext ' Reading order
                    .MergeCells = False ' Merge cells
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow1 & "").Select()
                ' The label in column A of that last row is moved to column B, and column C of the
                ' same row is then cleared.
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & lastRow1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()

                Globals.ThisAddIn.Application.ActiveSheet.Range("C" & lastRow1 & "").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
            ' EndProgressBar runs on both the normal path and the error path.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
