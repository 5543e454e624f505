' Applies the user's chosen cleanup and restructuring options to the active Excel worksheet when
' the form's OK button is pressed, working through Office interop and helper methods of the same
' form. Control passes through one event handler that first checks the form's inputs, then changes
' sheets in place and calls the helpers, showing status text through processThread and calling
' EndPrb between steps. The handler shares form-level state with those helpers: it appends to the
' columnsToDelete list, checks new names against gCFOrderFields, and adds rows to the combine and
' total grids. A working copy of the sheet is tracked in tempSheet so that the Finally block can
' remove it on every exit path. ScreenUpdating and DisplayAlerts are switched off for the whole
' run and switched back on however the handler ends.
Imports System.Threading
Imports Microsoft.Office.Interop
Imports WINCER_PF

Partial Public Class Frm_ConfigureAndCreate
    Inherits Form

    ''' <summary>
    ''' Checks every chosen option first and exits before the sheet is changed if any check fails.
    ''' It then works in this order: blank rows, a working copy, date repair on "Date" headers,
    ''' combine, column totals, row totals, rename, queued deletions, selected-date repair, the
    ''' final "_C" copy, blank columns, queued column deletes, and finally removal of the working copy.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Declared outside the Try so the Finally block can still delete the working copy when a
        ' later step throws or exits early. It is reset to Nothing once deleted, so the sheet is
        ' never deleted twice.
        Dim tempSheet As Excel.Worksheet = Nothing
        Try
            ' With DisplayAlerts off, Worksheet.Delete and row or column deletions run without
            ' Excel confirmation prompts. Both settings are restored in Finally, which also runs
            ' when an Exit Sub inside this Try is taken.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            'do validations
            If chk_CombineColumns.Checked = True Then
                ' Every validation in this block runs before the workbook is touched, so a failed
                ' check leaves the sheet unchanged. Finally still restores the application
                ' settings.
                If chkl_selectColumnstoCombine.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be combined", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' SelectedItem is an Object. When nothing is chosen it is Nothing, and VB's
                ' late-bound = treats Nothing as equal to an empty string, so this test also
                ' catches an empty selection.
                If cb_CombineWith.SelectedItem = "" Then
                    MessageBox.Show("Please select delimiter with which the columns to be combined", "T-CAAT",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                If txt_ColumnName.Text = "" Then
                    MessageBox.Show("Please enter the new column name for the combined column", "T-CAAT",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If chk_TotalMultipleColumns.Checked = True Then
                'validation for user selection of columns to be added
                If chkl_TotalColumns.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be Summed", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                'validation for new column name 
                If txt_TotalColName.Text = "" Then
                    MessageBox.Show("Please enter the new column name for the Result column", "T-CAAT",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' The summed source columns are only queued here. They stay on the sheet until the
                ' queued-delete step near the end, so TotalColumns can still read them when it
                ' runs.
                If chk_DeleteColumnAddedColumns.Checked = True Then
                    For count As Integer = 0 To chkl_TotalColumns.CheckedItems.Count - 1
                        columnsToDelete.Add(chkl_TotalColumns.CheckedItems(count).ToString)
                    Next
                End If
            End If

            'validations to check whether user has selcted columns to be added based on which columns should be added
            If chk_TotalMutipleRows.Checked = True Then
                ' Uses the same Nothing-equals-empty-string comparison as the delimiter check, so
                ' an unselected combo box fails this test.
                If cb_SumRowsBasedOn.SelectedItem = "" Then
                    MessageBox.Show("Please select columns based on which the rows are to be added.", "T-CAAT",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If chkl_ColumnsToBeAdded.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be Added", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Each grid row must have a new name in its first cell. An empty cell, whose Value
                ' is Nothing, also compares equal to "" here.
                For count As Integer = 0 To dgv_TotalMultipleRows.Rows.Count - 1
                    If dgv_TotalMultipleRows.Rows(count).Cells(0).Value = "" Then
                        MessageBox.Show("Please enter new column name for the selected columns.", "T-CAAT",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
            End If

            'validations for Renaming columns
            If chk_RenameColumns.Checked = True Then
                If chkl_RenameColumns.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be Renamed", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
                For count As Integer = 0 To dgv_renameColumns.Rows.Count - 1
                    ' Same rule as the total-rows grid: every row needs a non-empty new name in
                    ' its first cell before any renaming starts.
                    If dgv_renameColumns.Rows(count).Cells(0).Value = "" Then
                        MessageBox.Show("Please enter new column name for the selected columns to be Renamed", "T-CAAT",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
            End If
            'validations for deleting selected columns
            If chk_DeleteSelectedColumns.Checked = True Then
                If chkl_DeleteSelectedColumns.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be deleted.", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            'validations for fix date with correct format
            If chk_FixDateWithCorrectFormat.Checked = True Then
                If chkl_DateColumnsToBeFixed.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select Date columns which needs to be Fixed.", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' Captured before any sheet copy changes the active sheet, so the final copy's name is
            ' built from the sheet the user started on.
            Dim BaseSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            processThread.Show("Configuring worksheet...Please wait")

            ''deleting the blank rows
            If chk_RemoveBlanRowsWithNoVAlues.Checked = True Then
                ' This step runs on the active sheet itself, before the working copy exists, so
                ' blank rows are removed from the user's sheet directly.
                processThread.Show("Blank/Empty rows are being deleted...Please wait")
                Try
                    'delete the blank rows
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selecting UsedRange and reading Selection back gives the block of rows to
                    ' scan. The row index j below is relative to the top of that range.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select

                    Dim selection As Excel.Range = CType(Globals.ThisAddIn.Application.Selection, Excel.Range)

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    If selection IsNot Nothing Then

                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        Dim rowCount As Integer = selection.Rows.Count

                        ' Rows are walked from the bottom up so that a deletion only shifts rows
                        ' that were already checked. Example: if rows 3 and 4 are both blank, row
                        ' 4 is deleted first and row 3 is still at index 3 when it is tested.
                        For j As Integer = rowCount To 1 Step -1

                            Dim currentRow As Excel.Range = CType(selection.Cells(j, 1).EntireRow, Excel.Range)

                            ' CountA counts non-empty cells across the entire worksheet row, so a
                            ' row is deleted only when no cell in it holds anything.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(currentRow) = 0 Then
                                currentRow.Delete()
                            End If

                        Next
                    End If
                Catch ex As Exception

                End Try
            End If

            'Fix Date with correct format
            Dim Sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                ' Copying with After places the copy right after the source, and Excel makes the
                ' copy the active sheet. That is why ActiveSheet is read on the next line.
                Globals.ThisAddIn.Application.Worksheets(Sheetname).Copy(After:=Globals.ThisAddIn.Application.Worksheets(Sheetname))
                tempSheet = CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet)
                ' The working copy takes whatever name ListOfSheetNames returns for "Temp". If any
                ' line here throws, tempSheet may stay Nothing and the following steps act on the
                ' original sheet.
                Dim tempSheetName As String = ListOfSheetNames("Temp")
                Globals.ThisAddIn.Application.ActiveSheet.Name = tempSheetName
            Catch ex As Exception

            End Try

            Try
                Dim cellValue As String = Nothing
                ' Counts come from UsedRange, so the loops below cover as many columns and rows as
                ' the used block holds, counted from column 1 and row 2.
                Dim colcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                Dim dateValue As String = Nothing
                Dim dateerror As Integer = 0

                For ColH As Integer = 1 To colcount
                    Try
                        ' An empty header cell has a Value of Nothing, so ToString throws. The
                        ' Catch turns that into an empty header that matches nothing.
                        cellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColH).Value.ToString
                    Catch ex As Exception
                        cellValue = ""
                    End Try
                    Try
                        ' The match is a case-sensitive substring test. For example, "Invoice
                        ' Date" matches, but "DATE" and "date" do not.
                        If cellValue.Contains("Date") Then
                            For RoW As Integer = 2 To rowcount
                                ' A cell holding a real date returns a Date from Value. After
                                ' switching to General, it returns its serial number instead,
                                ' which has no "/", so only dates stored as text go through the
                                ' conversion below.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).NumberFormat = "General"
                                Try
                                    dateValue = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value)
                                Catch ex As Exception
                                End Try
                                Try
                                    If dateValue.Contains("/") = True Then
                                        If dateerror = 1 Then
                                            dateerror += 1
                                            processThread.Show("Invalid Date format is being fixed...Please wait")
                                            Thread.Sleep(2000)
                                        End If
                                        Dim newdate As Double = 0
                                        ' Convert.ToDateTime parses using the current culture, so
                                        ' the regional settings decide which part is read as day
                                        ' and which as month. ToOADate gives the serial number
                                        ' Excel stores for dates, so writing it back makes the
                                        ' cell a true date. Text that does not parse throws, and
                                        ' that cell is left as it was.
                                        newdate = Convert.ToDateTime(dateValue).ToOADate
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value = newdate
                                    End If
                                Catch ex As Exception
                                End Try
                                Try
                                    If dateValue.Contains("'") = True Then
                                        ' Every apostrophe character is removed and the remaining
                                        ' text is written back to the cell. This test uses the
                                        ' text read before any conversion above.
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value = dateValue.Replace("'", "")
                                    End If
                                Catch ex As Exception
                                End Try
                                ' Applied to every data row of the matched column, whether or not
                                ' the cell was converted. Serial numbers then display as
                                ' day-month-year separated by hyphens.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).NumberFormat = "dd-MM-yyyy"
                            Next
                        End If
                        ' EndPrb and the save run once per column in the loop, not only for
                        ' columns whose header matched.
                        EndPrb()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception

            End Try

            'validations for deleting selected columns
            If chk_DeleteSelectedColumns.Checked = True Then
                If chkl_DeleteSelectedColumns.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select columns to be deleted.", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            'validations for fix date with correct format
            If chk_FixDateWithCorrectFormat.Checked = True Then
                If chkl_DateColumnsToBeFixed.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select Date columns for which the format needs to be fixed.", "T-CAAT",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            'combine columns
            Try
                If chk_CombineColumns.Checked = True Then
                    Try
                        ' The new name is checked against gCFOrderFields and against names
                        ' already in the combine grid.
                        If gCFOrderFields.Contains(txt_ColumnName.Text) Then
                            MessageBox.Show("Column name already exists in the selected sheet...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        If dgv_combineColumns.Rows.Count > 0 Then
                            For cols As Integer = 0 To dgv_combineColumns.RowCount - 1
                                If dgv_combineColumns.Rows(cols).Cells("NewColumnName").Value = txt_ColumnName.Text Then
                                    MessageBox.Show(
                                        "Column name already exists in the newly combined columns...Please enter new column name.",
                                        "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            Next
                        End If


                        processThread.Show("Selected columns are being Combined...Please wait")

                        'Add columns
                        Dim combineColumns As String = Nothing
                        ' The checked names are joined with "$". For example, checked "A", "B" and
                        ' "C" build "$A$B$C", because Nothing & "$" gives "$". TrimStart then
                        ' leaves "A$B$C".
                        For colCount As Integer = 0 To chkl_selectColumnstoCombine.CheckedItems.Count - 1
                            combineColumns = combineColumns & "$" & chkl_selectColumnstoCombine.CheckedItems(colCount).ToString
                        Next
                        combineColumns = combineColumns.TrimStart(CChar("$"))

                        ' One grid row is appended per run. It holds the joined source names, the
                        ' new column name and the delimiter.
                        dgv_combineColumns.Rows.Add()
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("ColumnNames").Value = combineColumns
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("NewColumnName").Value = txt_ColumnName.Text
                        ' Choosing "Others" stores the user's typed delimiter and flags it with
                        ' "Yes" in OtherDelim. Any other choice stores the combo text and leaves
                        ' the flag empty.
                        If cb_CombineWith.SelectedItem = "Others" Then
                            dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value = txt_others.Text
                            dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = "Yes"
                        Else
                            dgv_combineColumns.Rows(
                                    dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value =
                                cb_CombineWith.SelectedItem.ToString
                            dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = ""
                        End If

                    Catch ex As Exception
                    End Try

                    ' Sits outside the inner Try, so Combinecolumns is still called if building
                    ' the grid row threw. It is not called when a duplicate-name check exits.
                    Combinecolumns()
                    EndPrb()
                End If
            Catch
            End Try

            'add columns
            Try
                If chk_TotalMultipleColumns.Checked = True Then
                    processThread.Show("Multiple columns are being added...Please wait")
                    Try
                        ' Same duplicate-name rule as for combining, applied to the total column's
                        ' name and the names already in the totals grid.
                        If gCFOrderFields.Contains(txt_TotalColName.Text) Then
                            MessageBox.Show("Column name already exists in the selected sheet...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        If dgv_TotalMultipleColumns.Rows.Count > 0 Then
                            For cols As Integer = 0 To dgv_TotalMultipleColumns.RowCount - 1
                                If dgv_TotalMultipleColumns.Rows(cols).Cells("NewColNameMultipleCols").Value = txt_TotalColName.Text Then
                                    MessageBox.Show(
                                        "Column name already exists...Please enter new column name.",
                                        "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            Next
                        End If


                        'join the names of the columns to be added into one string
                        Dim colsTotal As String = Nothing
                        ' Joined with "$" exactly as in the combine step. For example, "Q1" and
                        ' "Q2" become "Q1$Q2".
                        For cols As Integer = 0 To chkl_TotalColumns.CheckedItems.Count - 1
                            colsTotal = colsTotal & "$" & chkl_TotalColumns.CheckedItems(cols).ToString
                        Next
                        colsTotal = colsTotal.TrimStart(CChar("$"))

                        dgv_TotalMultipleColumns.Rows.Add()
                        dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("ColNamesTotalMultipleCols").Value = colsTotal
                        dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("NewColNameMultipleCols").Value = txt_TotalColName.Text

                    Catch ex As Exception
                    End Try

                    ' Called even if appending the grid row failed, because only the grid-building
                    ' code is inside the inner Try.
                    TotalColumns()
                    EndPrb()
                End If
            Catch

            End Try

            'Add Multiple rows using same column name
            If chk_TotalMutipleRows.Checked = True Then
                processThread.Show("Multiple rows are being added for Selected columns...Please wait")
                ' TotalRows, RenameColumns and the steps that follow are not wrapped in their own
                ' Try. An exception from them reaches the outer Catch, which shows the message and
                ' skips every later step.
                TotalRows()
                EndPrb()
            End If

            'Rename Columns
            If chk_RenameColumns.Checked = True Then
                processThread.Show("Selected columns are being Renamed...Please wait")
                RenameColumns()
                EndPrb()
            End If

            'delete selected columns
            If chk_DeleteSelectedColumns.Checked = True Then
                processThread.Show("Selected columns are being Deleted...Please wait")
                ' Selected columns are only queued at this point. Removal happens at the end by
                ' matching row-1 header text, which by then reflects any renaming done above.
                For i As Integer = 0 To chkl_DeleteSelectedColumns.CheckedItems.Count - 1
                    columnsToDelete.Add(chkl_DeleteSelectedColumns.CheckedItems(i).ToString)
                Next
                EndPrb()
            End If

            'fix date with correct format
            If chk_FixDateWithCorrectFormat.Checked = True Then
                Dim selectedColumns As List(Of String) = New List(Of String)
                ' On each pass one more checked name is added, and then every column is scanned
                ' again. For example, with "X" and "Y" checked, pass 0 converts X, and pass 1
                ' converts X and Y again.
                For i As Integer = 0 To chkl_DateColumnsToBeFixed.CheckedItems.Count - 1
                    selectedColumns.Add(chkl_DateColumnsToBeFixed.CheckedItems(i).ToString)

                    Try
                        Dim cellValue As String = Nothing
                        Dim colcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
                        Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                        Dim dateValue As String = Nothing
                        Dim dateerror As Integer = 0

                        For ColH As Integer = 1 To colcount
                            Try
                                cellValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColH).Value.ToString
                            Catch ex As Exception
                                cellValue = ""
                            End Try
                            Try
                                ' Unlike the earlier "Date" substring test, this requires an exact
                                ' match between the header and a checked name.
                                If selectedColumns.Contains(cellValue) Then
                                    ' The counter restarts at 0 on each outer pass. The first
                                    ' matching column brings it to 1, so the status message and
                                    ' its two-second pause appear at most once per pass, on the
                                    ' first "/" value found.
                                    dateerror += 1
                                    For RoW As Integer = 2 To rowcount
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).NumberFormat = "General"
                                        Try
                                            dateValue = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value)
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            If dateValue.Contains("/") = True Then
                                                If dateerror = 1 Then
                                                    dateerror += 1
                                                    processThread.Show(
                                                        "Invalid Date format for selected columns are being fixed...Please wait")
                                                    Thread.Sleep(2000)
                                                End If
                                                Dim newdate As Double = 0
                                                newdate = Convert.ToDateTime(dateValue).ToOADate
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value =
                                                    newdate
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            If dateValue.Contains("'") = True Then
                                                Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).Value =
                                                    dateValue.Replace("'", "")
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, ColH).NumberFormat = "dd-MM-yyyy"
                                    Next
                                End If
                                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                            Catch ex As Exception
                            End Try
                        Next
                        EndPrb()
                    Catch ex As Exception

                    End Try
                Next
            End If

            Try
                Dim fnl_SheetName As String = Nothing
                ' The active sheet here is normally the working copy. Its copy becomes active, so
                ' the blank-column and queued-delete steps below act on this final copy.
                Globals.ThisAddIn.Application.ActiveSheet.Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)
                Try
                    ' The requested name is the starting sheet's name plus "_C". For example,
                    ' "Sales" asks for "Sales_C", and the name ListOfSheetNames returns is
                    ' applied.
                    fnl_SheetName = ListOfSheetNames(BaseSheetName & "_C")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = fnl_SheetName
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            'delete all blank/empty columns
            If chk_RemoveColumnsWithBlankRows.Checked = True Then
                processThread.Show("Blank/Empty columns are being deleted...Please wait")
                Try
                    'delete the blank columns
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select

                    Dim selection As Excel.Range = CType(Globals.ThisAddIn.Application.Selection, Excel.Range)

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    If selection IsNot Nothing Then

                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        Dim columnCount As Integer = selection.Columns.Count

                        ' Columns are walked right to left for the same reason as rows: a deletion
                        ' shifts only columns that were already checked.
                        For j As Integer = columnCount To 1 Step -1

                            Dim currentColumn As Excel.Range = CType(selection.Cells(1, j).EntireColumn, Excel.Range)

                            ' The entire worksheet column must hold no values for it to be
                            ' deleted.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(currentColumn) = 0 Then
                                currentColumn.Delete()
                            End If

                        Next
                    End If
                Catch ex As Exception

                End Try
            End If

            'delete the columns marked for deletion
            If columnsToDelete.Count > 0 Then
                Try
                    ''loop to delete columns
                    Dim lastColumnUsed As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)

                    'loop through heading row 
                    For colCount As Integer = lastColumnUsed To 1 Step -1
                        'cell value in the heading row to be checked whether the selected column has a value in it
                        With Globals.ThisAddIn.Application.ActiveSheet
                            Dim currentCellValue As String = Nothing
                            currentCellValue = CStr(.Cells(1, colCount).Value)
                            'check if the heading is one of the columns to be deleted
                            If columnsToDelete.Contains(currentCellValue) Then
                                Try
                                    ' Address(True, False) makes the row absolute and the column
                                    ' relative, giving for example "C$1". Splitting on "$" keeps
                                    ' "C", which then selects columns "C:C".
                                    Dim columnstodeleteLetter As String = Split(CStr(.Cells(1, colCount).Address(True, False)), "$")(0)
                                    .Columns((columnstodeleteLetter & ":" & columnstodeleteLetter)).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                                Catch ex As Exception

                                End Try

                            End If
                        End With
                    Next
                Catch ex As Exception

                End Try
            End If

            Try
                ' Only the working copy made above is deleted.
                For Each Worksheet As Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    ' Worksheets are matched by name against the tracked working copy. tempSheet
                    ' is cleared after deletion so that Finally does not try to delete it again.
                    If tempSheet IsNot Nothing AndAlso Worksheet.Name = tempSheet.Name Then
                        Worksheet.Delete()
                        tempSheet = Nothing
                        Exit For
                    End If
                Next
                ' Saving here keeps the workbook without the working copy before the form closes.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception

            End Try

            EndPrb()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            ' The form closes only on this success path. After an error it stays open with its
            ' grids and selections intact.
            Me.Close()
        Catch ex As Exception
            ' Any exception not caught by an inner block ends up here. Its message is shown to the
            ' user, and every later step is skipped.
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Try
                ' Reached after an early Exit Sub or an error while the working copy still exists.
                ' The copy is removed and the workbook saved, and any failure in doing so is
                ' ignored.
                If tempSheet IsNot Nothing Then
                    tempSheet.Delete()
                    tempSheet = Nothing
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
            Catch ex As Exception
            End Try
            ' Restored on every exit path, so Excel is never left with screen updating or alerts
            ' switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
