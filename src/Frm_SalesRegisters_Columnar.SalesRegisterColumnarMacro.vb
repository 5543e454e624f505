' Turns the active sheet's transaction rows into a columnar sales register. It builds a pivot
' table on a new sheet, with Date, LedgerName, VchType and VchNumber as row fields, CorrLedgerName
' as column headings and the sum of NetAmount as values. The pivot is then copied as plain values
' onto another new sheet, which is reshaped: the top row is removed, headers are styled, rows
' without a voucher number are filtered out and deleted, blanks are filled from above and the
' grand-total row is restyled. Every step works on whatever sheet is active, so the order of the
' Activate and Sheets.Add calls decides which sheet each step changes.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Tools.Ribbon
Imports System.Net.Mail
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles
Imports WINCER_PF
Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub SalesRegisterColumnarMacro()

        ' The source sheet name is captured first because each Sheets.Add below makes the new
        ' sheet active, and the source is reactivated by this name later.
        ASheetName = Globals.ThisAddIn.Application.ActiveSheet.Name


        Try


            Dim thisRange As Excel.Range
            Dim PastingRange As Excel.Range
            Dim PivotsheetName As String = Nothing
            Dim PivotTab As String = Nothing

            ' The pivot sheet is named "PT_SalesReg" and the pivot table "SalesReg_PT"; the table
            ' name is the key for every PivotTables lookup below.
            Try
                If ASheetName.Length > 28 Then
                    PivotsheetName = ASheetName.Substring(0, 25)
                    PSheetName = "PT_SalesReg"
                    PivotTab = "SalesReg_PT"
                Else
                    PSheetName = "PT_SalesReg"
                    PivotTab = "SalesReg_PT"
                End If

            Catch ex As Exception

            End Try

            ' Alerts are off so that adding and renaming sheets raises no prompts.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(ASheetName))
            ' Renaming fails if a sheet of that name already exists; the fallback appends the
            ' current second, e.g. "PT_SalesReg_37".
            Try
                PSheetName = PSheetName
                Globals.ThisAddIn.Application.ActiveSheet.Name = PSheetName
            Catch ex As Exception
                PSheetName = PSheetName & "_" & Now.Second
                Globals.ThisAddIn.Application.ActiveSheet.Name = PSheetName
            End Try
            Globals.ThisAddIn.Application.Application.DisplayAlerts = True
            ' The source must be active again because UsedRange is read from ActiveSheet, which is
            ' still the new pivot sheet at this point.
            Globals.ThisAddIn.Application.Sheets(ASheetName).Activate()
            ' The whole used range becomes the pivot source, so its first row must hold the
            ' headers Date, LedgerName, CorrLedgerName, VchType, VchNumber and NetAmount. If one
            ' is missing, the PivotFields lookup throws and the outer Catch ends the macro.
            thisRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange 'can be changed


            Globals.ThisAddIn.Application.Sheets(PSheetName).Activate()

            ' The pivot cache and table are placed at A1 of the pivot sheet, which is active now.
            Globals.ThisAddIn.Application.ActiveWorkbook.PivotCaches.Create(Excel.XlPivotTableSourceType.xlDatabase, SourceData:=thisRange).CreatePivotTable(TableDestination:=Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1), TableName:=PivotTab)


            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("Date")
                .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                .Position = 1
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("LedgerName")
                .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                .Position = 2
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("CorrLedgerName")
                .Orientation = Excel.XlPivotFieldOrientation.xlColumnField
                .Position = 1
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("VchType")
                .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                .Position = 3
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("VchNumber")
                .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                .Position = 4
            End With

            Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).AddDataField(Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab).PivotFields("NetAmount"), "Sum of NetAmount", Excel.XlConsolidationFunction.xlSum)
            With Globals.ThisAddIn.Application.ActiveSheet.PivotTables(PivotTab)
                ' The tabular layout gives each row field its own column in position order: Date
                ' in A, LedgerName in B, VchType in C and VchNumber in D. The filter on field 4
                ' further down relies on this.
                .RowAxisLayout(Excel.XlLayoutRowType.xlTabularRow)
            End With

            Try

                Dim Ps As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range(Ps).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveWindow.ScrollWorkbookTabs(Position:=Excel.Constants.xlBoth)

                ' The new result sheet becomes active with A1 selected, so the two pastes below
                ' land at A1.
                Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(PSheetName))
                Try
                    ResultShtName = "SalesReg_Columnar"
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ResultShtName
                Catch ex As Exception
                    ResultShtName = "SalesReg_Columnar" & "_" & Now.Second
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ResultShtName
                End Try

                ' The first paste brings formats; the second pastes over the same cells with
                ' values only, so the result holds static data rather than a pivot.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAllUsingSourceTheme, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' Clipboard mode is cleared before the delete so the copy marquee is dropped.
                Globals.ThisAddIn.Application.CutCopyMode = False
                ' Deleting the pivot's top row moves the rows below it up by one.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()


                ' Because the data starts at A1, the used-range row count equals the last row
                ' number.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                ' The address looks like "$A$1:$X$120". The part after the colon has its dollar
                ' signs removed and goes through REMOVEALPHA, and the result is used as the column
                ' part of the filter range address.
                Dim ColLength As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ColLength = Split(ColLength, ":")(1)
                ColLength = ColLength.Replace("$", "")
                ColLength = REMOVEALPHA(ColLength)
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                    With Globals.ThisAddIn.Application.Selection.Font
                        .Bold = True
                    End With
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        ' 65535 is 255 + 255×256 in Excel's colour encoding: full red and full
                        ' green, i.e. yellow.
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With

                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' Column A holds the Date row field, so it gets a date format.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"


                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Rows 2 to LastRow-1 are selected so the header row and the last (grand
                    ' total) row are kept. For example, with LastRow = 50, rows 2:49 are selected.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2" & ":" & LastRow - 1 & "").Select()
                    ' Filtering column 4 (VchNumber) for empty values leaves visible only rows
                    ' with no voucher number. Deleting the selection while the filter is on
                    ' removes only those visible rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & ColLength & "$" & LastRow).AutoFilter(Field:=4, Criteria1:="=")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    ' Clears the filter criteria so that the remaining voucher rows show again.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception

            End Try

            Try
                ' Runs against the result sheet, which is still active. Any failure is ignored, so
                ' the formatting below still runs.
                FillFromAbove()
            Catch ex As Exception
            End Try



            Try

                ' The used-range row count is taken as the last row number, which holds the grand
                ' total.
                Dim PT As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & PT & "").Select()

                With Globals.ThisAddIn.Application.Selection.Font
                    .Bold = True
                End With
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlSolid
                    .PatternColorIndex = Excel.Constants.xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & PT & "").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .VerticalAlignment = Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & PT & "").Select()
                ' The label is styled before the cut so that its bold fill and alignment move with
                ' it into column B; column C in that row is then cleared.
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & PT & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.ActiveSheet.Range("C" & PT & "").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try

            ' Every inner block swallows its own errors, so this outer Try only sees failures from
            ' sheet setup and pivot creation.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' On such a failure, the progress bar is closed and alerts and screen updating are
            ' turned back on before leaving.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

    End Sub
End Class
