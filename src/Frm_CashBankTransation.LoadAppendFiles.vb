' Builds one combined worksheet from the month-wise sheets listed in DB_MonthWiseShtNames and
' places it right after the sheet that was active. When DB_Monthly_Consolidate is "Yes", it then
' runs a grouped query over that sheet and exports the result to a consolidation sheet. Each
' source sheet's used range is copied into column B onward, with the header row taken only from
' the first sheet. Column A gets the source sheet name at the start of each block, and that name
' is then filled down to every row of the block. RCount carries the next free row between steps,
' and Ary_SelectedCells collects the column A cell where each block begins. The resulting sheet
' names are left in DB_AppendFilesShtName and DB_ConsolidateShtName, and the query settings are
' placed in s, GFName and gREQryStr just before FrmResultsEarlyBinding is called.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32.TaskScheduler
Imports PRISAREX_GRD


Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub LoadAppendFiles()
        ' Rebuilt from scratch so it holds only the block-start cells written by this run.
        Ary_SelectedCells.Clear()
        AVSheet = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            ' Add's second argument is After, so the new sheet lands right after AVSheet and
            ' becomes the active sheet, which the rename below relies on.
            Globals.ThisAddIn.Application.ActiveWorkBook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkBook.Sheets(AVSheet))
            Dim ShtNameCommonStr = "AppendFiles"
            Dim ShtName As String = ListOfSheetNames(ShtNameCommonStr)

            '***Change Sheet name
            Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName

            '***Take header value here
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"

            '***Fill data here
            Dim AryShtNames As New ArrayList
            For i = 0 To DB_MonthWiseShtNames.Count - 1
                AryShtNames.Add(DB_MonthWiseShtNames(i).ToString())
            Next
            Dim RCount As Integer = 0
            For ii = 0 To AryShtNames.Count - 1
                Dim ShtName1 As String = AryShtNames(ii).ToString()
                ' The listed names carry a "$" suffix, the same suffix the query below appends to
                ' a sheet name; removing it gives the plain Excel sheet name.
                ShtName1 = ShtName1.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(ShtName1).Select()
                Dim RngCountAdd As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' UsedRange.Address is absolute, such as "$A$1:$H$120". Splitting on ":" and
                ' dropping "$" leaves the bottom-right cell, "H120", as the end of the copy range.
                Dim SplitRng() As String = RngCountAdd.Split(New Char() {CChar(":")})
                SplitRng(1) = SplitRng(1).Replace("$", "")

                ''***Copy to Append Files
                If ii = 0 Then
                    ' Only the first sheet contributes its header row; later sheets start at row 2
                    ' so headers are not repeated.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & SplitRng(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & SplitRng(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(ShtName).Select()
                ' RCount is the combined sheet's used row count after the previous paste, so each
                ' block lands on the next free row. For the first sheet RCount is 0, so the paste
                ' starts at B1 and leaves the "WorkSheetName" header in A1 untouched.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & RCount + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode() = False
                ' The name goes on the block's first data row: row 2 for the first sheet, since
                ' row 1 holds its header, and otherwise the first pasted row.
                If ii = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RCount + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & RCount + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & RCount + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & RCount + 1 & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ShtName1
                ' Example: a first sheet with A1:H10 pastes to B1:I10, A2 gets its name, and
                ' RCount becomes 10; a second sheet with A1:H8 copies A2:H8 to B11:I17, A11 gets
                ' its name, and RCount becomes 17.
                RCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    ' Going back to the source sheet and selecting A1 replaces its copy selection;
                    ' a failure here is ignored.
                    Globals.ThisAddIn.Application.Sheets(ShtName1).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try
            Next

            Try
                Dim ReValueFrmActiveCell As String = Nothing
                Dim ReValueFrmActiveCell1 As String = Nothing
                ' FRow serves as the column index (column A) and LCol as the last row, so the
                ' ranges below run down column A to row RCount.
                Dim FRow = 1
                Dim LCol = RCount
                Dim rowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                ReValueFrmActiveCell = "WorkSheetName"
                ReValueFrmActiveCell1 = System.Text.RegularExpressions.Regex.Replace(ReValueFrmActiveCell, "[^A-Za-z0-9_]", "")

                Globals.ThisAddIn.Application.Worksheets(ShtName).Select()
                ' Starts at row 3 because row 1 holds the header and row 2 already holds the first
                ' sheet's name.
                Dim cellRange12 As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, FRow), Globals.ThisAddIn.Application.Cells(LCol, FRow))
                cellRange12.Select()

                Dim CellDataformat As String = Nothing
                ' Selecting the range makes its top cell, A3, active, so this reads A3's number
                ' format, which is reapplied to the filled cells further down.
                CellDataformat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim Cell_Value As String = Nothing

                Try
                    ' In VB, comparing Nothing with "" gives True, so cells with no value are
                    ' cleared as well, and every such cell then counts as a blank for SpecialCells
                    ' below.
                    For Each c As Microsoft.Office.Interop.Excel.Range In cellRange12
                        Cell_Value = c.Value()
                        If Cell_Value = "" Then
                            c.Clear()
                        End If
                    Next
                Catch ex As Exception
                End Try

                Dim FLCol1 = 1
                cellRange12.Select()
                Try
                    For Each c As Microsoft.Office.Interop.Excel.Range In cellRange12
                        Cell_Value = c.Value()
                        If Cell_Value = "" Then
                            ' The address has the form "$A$5", so the third piece after splitting
                            ' on "$" is the row number, here 5. FLCol1 stays 1 when no empty cell
                            ' is found.
                            FLCol1 = Split(c.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.Worksheets(ShtName).Select()
                Dim cellRange13 As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(FLCol1, FRow), Globals.ThisAddIn.Application.Cells(LCol, FRow))
                cellRange13.Select()
                Try
                    ' Each blank gets "=R[-1]C", the cell directly above, so a sheet name repeats
                    ' down its block until the next name. SpecialCells raises an error when there
                    ' are no blanks, and that skips the rest of this block.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                    With cellRange13
                        ' Writing the values back over themselves turns the formulas into fixed
                        ' text, so later moves or sorts cannot change the names.
                        .Value = .Value
                    End With

                    Globals.ThisAddIn.Application.Selection.NumberFormat = CellDataformat

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                ' Column A takes column B's formats: B2's format is applied to A2 through
                ' A(RCount), and then B1's header format is applied to A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RCount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Microsoft.Office.Interop.Excel.Constants.xlNone, False, False)
                Globals.ThisAddIn.Application.CutCopyMode() = False
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Microsoft.Office.Interop.Excel.Constants.xlNone, False, False)
        Catch ex As Exception
            ' A failure anywhere while building the sheet closes the progress bar and ends the
            ' run, so the formatting and consolidation below do not happen.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' End(xlToRight) stops before the first empty cell, so the centering covers the header
            ' only up to its first gap.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        ' Taken from the active sheet, which at this point is the combined sheet.
        DB_AppendFilesShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Try
            Dim FlgShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            If DB_Monthly_Consolidate = "Yes" Then

                s = Globals.ThisAddIn.Application.ActiveWorkBook.FullName
                GFName = "CashBank_Extract"
                ' Groups the combined sheet's rows by Particulars, giving a row count and the
                ' Debit and Credit sums rounded to two decimals. The "$" after the sheet name is
                ' how the OleDb Excel provider names a worksheet as a table. Count(IsNull(...))
                ' counts every row in the group, because IsNull never returns Null.
                gREQryStr = "Select [Particulars] As ClassifyOn_Particulars,Count(IsNull([Particulars])) As CountOfParticulars,Round(Sum([Debit]),2) As [SumOfDebit],Round(Sum([Credit]),2) As [SumOfCredit] From [" & FlgShtName & "$] Group By [Particulars] Order By [Particulars] Asc"
                Using NewForm As FrmNavigate = New FrmNavigate()
                With NewForm
                    If FrmResultsEarlyBinding() = True Then
                        ' An empty result ends the run with a message, which also skips the step
                        ' at the end that makes the combined sheet active again.
                        If cDs.Tables(0).Rows.Count = 0 Then
                            EndProgressBar()
                            MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else 'cDs.Tables(0).Rows.Count > 0

                            '***Clear Classification Array
                            AryClassifyFld.Clear()
                            AryClassifyDel.Clear()
                            ' Alerts and screen updating are turned off before LoadClassify and
                            ' ExportToExcel run; this method does not set them back.
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            '*****Load Classification Field to Array
                            .LoadClassify()

                            'Report Consolidate
                            .ExportToExcel()

                            'Set to ConsolidateShtName
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Name = "ConsolidateDB"
                            Catch ex As Exception
                                ' Taken when the name already exists. The current second is added,
                                ' giving a name such as ConsolidateDB_37. If that name is taken
                                ' too, the sheet keeps the name Excel gave it.
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ConsolidateDB" & "_" & Now.Second
                                Catch ex2 As Exception
                                End Try
                            End Try
                            ' Records whichever name the rename achieved, or the name Excel gave
                            ' the sheet.
                            DB_ConsolidateShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Globals.ThisAddIn.Application.Columns("C:D").Select()
                            ' In the query's column order, the Debit and Credit sums are the third
                            ' and fourth columns.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        End If
                    End If
                End With
                End Using
            End If

            ' Makes the combined sheet active again whether or not the consolidation ran.
            Globals.ThisAddIn.Application.Sheets("" & FlgShtName & "").Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
