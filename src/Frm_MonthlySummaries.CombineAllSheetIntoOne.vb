' Merges the rows of each worksheet named in Ary_SelectedWorkSheetNames into one new sheet, writes
' each source sheet's name into column A beside its rows, and then deletes the source sheets. The
' work is driven through the add-in's Excel Application object, mostly by selecting a range and
' then acting on Selection, ActiveSheet or ActiveCell, so each step depends on what the step
' before left selected. Ary_SelectedWorkSheetNames is the input list; Ary_SelectedCells is rebuilt
' to record the cell where each sheet's block starts, and that list is used later to highlight
' those cells. Most phases sit in their own Try with an empty Catch, so formatting and deletion
' still run after a failed phase, while errors outside them reach the message box.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD.WinGrid
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging


Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form


#Region "Consolidate data"
    ''' <summary>
    ''' With an empty name list the loops never run and the new sheet keeps only its header in A1.
    ''' </summary>
    Private Sub CombineAllSheetIntoOne()
        STartProgressBar()

        'Populates all the data containing worksheets into 1 worksheets and appends the worksheetname in each rows
        'The original worksheets are subsequently deleted

        Ary_SelectedCells.Clear()

        Try
            'Assume Cell A1 of the ActiveSheet is selected

            Dim CurSheetName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name) 'Active sheet name

            ' Worksheets.Add activates the inserted sheet, which is why the name can be set
            ' through ActiveSheet on the next steps.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(CurSheetName))

            Dim s1 As String = "DB_Extract"
            ' The sheet name comes from ListOfSheetNames for the base "DB_Extract"; the same value
            ' is used below to reselect this sheet by name after each trip to a source sheet.
            Dim MonthlyRecords As String = ListOfSheetNames(s1)

            Globals.ThisAddIn.Application.ActiveSheet.Name = MonthlyRecords

            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"

            Dim Row_Index As Integer = 0

            ' Row_Index holds the last used row of the combined sheet, so each block is pasted in
            ' column B directly below the previous one. For example, a first sheet ending at F20
            ' fills rows 1 to 20, and a second sheet ending at D10 gives 9 data rows pasted from
            ' B21 to row 29.
            For count As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim WorksheetName As String = Ary_SelectedWorkSheetNames.Item(count).ToString()
                ' Any "$" characters in a listed name are removed before it is used to look up the
                ' sheet.
                WorksheetName = WorksheetName.Replace("$", "")

                Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
                ' UsedRange.Address is absolute, e.g. "$A$1:$F$20", so index 1 after the split is
                ' the bottom-right cell. A sheet whose used range is one cell has no ":", so its
                ' address is doubled to give the same form.
                Dim AddressOfUsedRangeAddress As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address)
                If Not AddressOfUsedRangeAddress.Contains(":") Then AddressOfUsedRangeAddress &= ":" & AddressOfUsedRangeAddress
                Dim UsedRangeCellAddress() As String = AddressOfUsedRangeAddress.Split(":"c)
                UsedRangeCellAddress(1) = UsedRangeCellAddress(1).Replace("$", "")

                If count = 0 Then
                    'Copy data from worksheet A1 onwards for the first worksheet so column heading can be retained
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & UsedRangeCellAddress(1) & "").Select()
                Else
                    'Copy data from worksheet A2 onwards so column heading is not required for subsequent worksheets
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & UsedRangeCellAddress(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Sheets(MonthlyRecords).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & CStr(Row_Index + 1) & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = 0

                ' For the first sheet, row 1 holds the copied headings, so its name goes one row
                ' lower in A2; for later sheets the first pasted row is already data.
                If count = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(Row_Index + 2) & "").Select()
                    Ary_SelectedCells.Add(("A" & CStr(Row_Index + 2) & ""))
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & CStr(Row_Index + 1) & "").Select()
                    Ary_SelectedCells.Add(("A" & CStr(Row_Index + 1) & ""))
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = WorksheetName
                ' A1 is always filled, so the used range starts at row 1 and its row count equals
                ' the last used row.
                Row_Index = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                ' Returns the source sheet's selection to A1; any failure here is ignored.
                Try
                    Globals.ThisAddIn.Application.Sheets(WorksheetName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next


            ' Copies each sheet name in column A down to every row of its block.
            Try
                'For pasting D/F amount to every cell below
                Dim ColumnLetter As String = Nothing
                Dim ColumnName As String = Nothing


                Dim column As Integer
                Dim row As Integer


                column = 1
                row = Row_Index
                Dim NumberOfColumns As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)

                ColumnLetter = "WorkSheetName"
                ColumnName = System.Text.RegularExpressions.Regex.Replace(ColumnLetter, "[^A-Za-z0-9_]", "")

                Dim xRng As Microsoft.Office.Interop.Excel.Range
                Dim sCritera As String
                Dim xCell As Microsoft.Office.Interop.Excel.Range

                With Globals.ThisAddIn.Application.Worksheets(MonthlyRecords).Select
                    ' The range starts at A3 because A2 holds the first sheet's name and ends at
                    ' the last used row.
                    xRng = CType(Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, column), Globals.ThisAddIn.Application.Cells(row, column)), Microsoft.Office.Interop.Excel.Range)
                End With
                xRng.Select()

                'find the row where there is D/F amount exist
                sCritera = Nothing

                ' After selecting the range the active cell is A3, so its number format is kept
                ' and reapplied to the filled cells at the end.
                sCritera = CStr(Globals.ThisAddIn.Application.ActiveCell.NumberFormat)

                Dim CellContent As String = Nothing

                Try
                    ' Cells reading as empty, including those holding an empty string, are cleared
                    ' of content and formatting so the blank-cell selection below picks them up.
                    For Each xCell In xRng
                        CellContent = CStr(xCell.Value())

                        If CellContent = "" Then
                            xCell.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try


                Dim FirstRowNum As Integer = 1

                xRng.Select()

                Try
                    ' Finds the first empty cell in the range; FirstRowNum stays 1 if none is
                    ' found.
                    For Each xCell In xRng
                        CellContent = CStr(xCell.Value())

                        If CellContent = "" Then
                            ' An address such as "$A$5" splits into "", "A" and "5", so index 2 is
                            ' the row number.
                            Dim AddressOfCellContent() As String = Split(xCell.Address, "$")
                            FirstRowNum = CInt(AddressOfCellContent(2))
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try

                With Globals.ThisAddIn.Application.Worksheets(MonthlyRecords).Select
                    xRng = CType(Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(FirstRowNum, column), Globals.ThisAddIn.Application.Cells(row, column)), Microsoft.Office.Interop.Excel.Range)
                End With
                xRng.Select()

                Try
                    ' SpecialCells raises an error when the range has no blank cells, which skips
                    ' the rest of this Try.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' R[-1]C refers to the cell directly above, so each blank repeats the nearest
                    ' name above it. In the example, A3 to A20 take the first sheet's name and A22
                    ' to A29 take the second.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                    With xRng
                        ' Assigning the values back turns the fill-down formulas into fixed text.
                        .Value = .Value
                    End With

                    ' Selection is still the set of formerly blank cells, so only the filled cells
                    ' get the saved format.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = sCritera
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            Try
                ' Only the formatting of B2, the first data cell, is pasted onto the name column's
                ' data rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CStr(Row_Index) & "").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial( _
                                       Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, _
                                       Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
                                       SkipBlanks:=False, _
                                       Transpose:=False)


                Globals.ThisAddIn.Application.CutCopyMode = 0
            Catch ex As Exception

            End Try

            ' This header step is outside any inner Try, so a failure here goes to the outer Catch
            ' and skips highlighting and deletion.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.Selection.PasteSpecial( _
                                   Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, _
                                   Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
                                   SkipBlanks:=False, _
                                   Transpose:=False)

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' xlDown stops before the first empty cell, so the selection runs from A2 to the
                ' end of the filled names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                    .MergeCells = False
                End With


                Globals.ThisAddIn.Application.Selection.Font.Bold = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try


            Try
                ' Runs after bold was switched off above, so the shading and bold mark only each
                ' sheet's first-row cell recorded in Ary_SelectedCells.
                Dim VariableForCount As Integer = Ary_SelectedCells.Count - 1

                For counter As Integer = 0 To VariableForCount
                    Dim ActiveCellAddress As String = Ary_SelectedCells.Item(counter).ToString()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(ActiveCellAddress & "").Select()

                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
                        .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
                        .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Next
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.CutCopyMode = 0
            ' Autofit comes after the names are filled so column A is sized to them.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try
                'Delete the worksheets
                Globals.ThisAddIn.Application.DisplayAlerts = False 'Suppress the dialog

                For count As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim WorksheetName As String = Ary_SelectedWorkSheetNames.Item(count).ToString()
                    WorksheetName = WorksheetName.Replace("$", "")
                    ' If one deletion fails, the Catch skips the remaining deletions and the final
                    ' reselection of the combined sheet.
                    Globals.ThisAddIn.Application.Sheets(WorksheetName).Delete()
                Next

                Globals.ThisAddIn.Application.Sheets(MonthlyRecords).Select()

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only errors raised outside the inner Try blocks reach here, for example a listed
            ' sheet that cannot be selected in the copy loop.
            MessageBox.Show("The consolidation could not be completed: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


        ' Runs whether or not the outer Try caught an error.
        EndProgressBar()

    End Sub


#End Region

End Class
