' Builds one stacked worksheet from the month-wise sheets listed in DB_MonthWiseShtNames and, when
' monthly consolidation is on, a ledger-wise summary of it. LoadAppendFiles inserts a new sheet
' after the active one. It stacks each source sheet's used range from column B onward, taking the
' header only from the first sheet, and labels every row in column A with the sheet it came from.
' It then formats column A like the data, aligns and colours the sheet, and stores its name in
' DB_AppendFilesShtName. The summary step queries that sheet through FrmResultsEarlyBinding and
' FrmNavigate, then records the exported sheet in DB_ConsolidateShtName.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.RightToLeft
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through the Excel selection, so each Select before a Copy, Paste or Selection property
    ''' matters. Ary_SelectedCells ends up holding the column A cell where each source sheet's block
    ''' starts.
    ''' </summary>
    Private Sub LoadAppendFiles()
        Ary_SelectedCells.Clear()
        AVSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim ShtSheetName As String = ""
        Dim AppendFiles As String = ""
        Try
            ' The sheet is added after the one named in AVSheet and becomes active, which the
            ' rename and A1 header below rely on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(AVSheet))
            ShtSheetName = "AppendFiles"
            AppendFiles = ListOfSheetNames(ShtSheetName)
            Globals.ThisAddIn.Application.ActiveSheet.Name = AppendFiles
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"
            Dim LstAppendFiles As New ArrayList
            For Cnt As Integer = 0 To DB_MonthWiseShtNames.Count - 1
                LstAppendFiles.Add(DB_MonthWiseShtNames(Cnt).ToString)
            Next
            Dim SheetCount As Integer = 0
            For LsafCnt As Integer = 0 To LstAppendFiles.Count - 1
                Dim ActSheetName As String = LstAppendFiles(LsafCnt).ToString
                ActSheetName = ActSheetName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(ActSheetName).Select()
                Dim ShtRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim Col As String() = ShtRange.Split(":"c)
                ' A used range address looks like "$A$1:$H$120", so the part after the colon,
                ' without dollar signs, is the bottom-right cell that ends the copy range. A
                ' single-cell used range has no colon, so Col(1) raises and the outer handler
                ' reports it.
                Col(1) = Col(1).Replace("$", "")
                ' Only the first sheet brings its header row; later sheets start at row 2, so the
                ' header appears once.
                If LsafCnt = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & Col(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & Col(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(AppendFiles).Select()
                ' Data goes into column B, leaving column A for source names; SheetCount is the
                ' last filled row, so each block starts right below the previous one.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & SheetCount + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = 0
                ' For the first sheet row 1 is the header, so its label goes one row lower.
                ' Example: a 100-row first sheet pastes to B1 and is labelled at A2. A 50-row
                ' second sheet then pastes 49 data rows at B101 and is labelled at A101, which
                ' leaves SheetCount at 149.
                If LsafCnt = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & SheetCount + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & SheetCount + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & SheetCount + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & SheetCount + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ActSheetName
                ' The used range here starts at A1, so its row count is the last filled row.
                SheetCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.Sheets(ActSheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next
            Try
                Dim LastCol As String = Nothing
                Dim FirstColIndex As Integer = 1
                Dim LastColIndex As Integer = SheetCount
                Dim LastRowIndex As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                LastCol = "WorkSheetName"
                Dim format As String = "[^A-Za-z0-9_]"
                Dim LastColName As String = Regex.Replace(LastCol, format, "")
                Dim selRange = Globals.ThisAddIn.Application.Worksheets.Item(AppendFiles).Select
                ' Column A from row 3 to the last stacked row; FirstColIndex is the column, while
                ' LastColIndex actually holds a row number.
                Dim ReqRange As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, FirstColIndex), Globals.ThisAddIn.Application.Cells(LastColIndex, FirstColIndex))
                selRange = Nothing
                ReqRange.Select()
                Dim numberFormatColumn As String = Nothing
                ' Number format of A3, reapplied later to the filled cells.
                numberFormatColumn = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim CellText As String = Nothing
                Try
                    ' An empty cell's Value is Nothing, which equals "" in VB. Clear removes
                    ' anything left in such cells so SpecialCells treats them as blank.
                    For Each rg As Excel.Range In ReqRange
                        CellText = rg.Value
                        If CellText = "" Then
                            rg.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim CountofColoumn As Integer = 1
                ReqRange.Select()
                Try
                    For Each RG1 As Excel.Range In ReqRange
                        CellText = RG1.Value
                        If CellText = "" Then
                            ' "$A$5" splits on "$" into "", "A" and "5", so index 2 is the row of
                            ' the first empty cell; with none, CountofColoumn stays 1.
                            CountofColoumn = Split(RG1.Address(), "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim selRange1 = Globals.ThisAddIn.Application.Worksheets.Item(AppendFiles).Select
                Dim ReqBlankRange As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(CountofColoumn, FirstColIndex), Globals.ThisAddIn.Application.Cells(LastColIndex, FirstColIndex))
                selRange1 = Nothing
                ReqBlankRange.Select()
                Try
                    ' SpecialCells raises when nothing is blank, and the catch then skips the
                    ' whole fill step.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Each blank refers to the cell above. A run of blanks therefore chains back
                    ' to the nearest label, so every row of a block shows its source sheet.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With ReqBlankRange
                        ' Writing Value back onto itself replaces the formulas with their results,
                        ' so the labels stop depending on neighbouring cells.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = numberFormatColumn
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            Try
                ' Copies the formats of the first data and header cells in column B onto column A.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & SheetCount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = 0
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Catch ex As Exception
            ' Any error while building the sheet stops the progress bar and leaves the method
            ' before formatting and consolidation.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = XlHAlign.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = XlReadingOrder.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Centres the header row from A1 to the last contiguous filled cell on its right.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = XlHAlign.xlCenter
                .VerticalAlignment = XlVAlign.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = XlReadingOrder.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        DB_AppendFilesShtName = Globals.ThisAddIn.Application.ActiveSheet.Name


        'Consolidate
        Try
            Dim ShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Consolidation runs only when DB_Monthly_Consolidate is exactly "Yes".
            If DB_Monthly_Consolidate = "Yes" Then
                s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                GFName = "DayBook_Extract"
                Dim CriteriaFldName As String = "LedgerName"
                ' Groups the stacked sheet's rows by LedgerName, summing Debit and Credit rounded
                ' to two places; [Name$] addresses a worksheet as a table in Excel OLE DB SQL.
                ' Count over IsNull counts every row of a group, since IsNull never returns Null.
                gREQryStr = "Select [" & CriteriaFldName & "] As ClassifyOn_" & CriteriaFldName & ",Count(IsNull([" & CriteriaFldName & "])) As CountOfLedgerName,Round(Sum([Debit]),2) As [SumOfDebit],Round(Sum([Credit]),2) As [SumOfCredit] From [" & ShtName & "$] Group By [" & CriteriaFldName & "] Order By [" & CriteriaFldName & "] Asc"
                Using Nav As New FrmNavigate
                With Nav
                    If FrmResultsEarlyBinding() = True Then
                        ' An empty result ends the method with a message, keeping the stacked
                        ' sheet.
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        AryClassifyFld.Clear()
                        AryClassifyDel.Clear()
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        .LoadClassify()
                        .ExportToExcel()
                        Try
                            ' If "ConsolidateDB" is taken the rename fails and the current second
                            ' is appended, e.g. "ConsolidateDB_42".
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "ConsolidateDB"
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "ConsolidateDB" & "_" & Now.Second
                        End Try
                        DB_ConsolidateShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Globals.ThisAddIn.Application.Columns("C:D").Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    End If
                End With
                End Using
            End If
            ' Leaves the stacked sheet active whether or not consolidation ran.
            Globals.ThisAddIn.Application.Sheets("" & ShtName & "").Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
