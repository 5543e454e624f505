' Drives the column-editing steps of an Excel add-in form. It loads the active sheet's headings
' into check lists and lets the user queue rename, combine and total operations in grids. It then
' applies those operations to the active worksheet, or writes a DataTable to a new sheet. The
' ItemCheck handlers add or remove grid rows keyed by the check-list index, and the CellClick
' handlers use that index to select the matching list item. The apply methods find source columns
' by their row-1 heading through HeadingColumn, append result columns after the used range and
' save the workbook; screen updating and alerts stay off until the form closes or is cancelled.
Imports system.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

    ''Rename Columns
    Protected Sub RenameColumns()
        Try
            Dim strtempsheetname As String
            strtempsheetname = Nothing

            ' Screen updating and alerts stay off after this method returns; only FormClosing and
            ' the cancel button turn them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim selectedsheetname = Globals.ThisAddIn.Application.ActiveSheet.name
            ' Copying a sheet after itself makes the copy the active sheet, so every later
            ' ActiveSheet call edits the copy and the original headings stay as they were.
            Globals.ThisAddIn.Application.Worksheets(selectedsheetname).Copy(After:=Globals.ThisAddIn.Application.Worksheets(selectedsheetname))
            Try
                ' If the rename fails, the error is swallowed and the copy keeps the name Excel
                ' gave it; the heading renames below still run on it.
                strtempsheetname = ListOfSheetNames("Temp")
                Globals.ThisAddIn.Application.ActiveSheet.name = strtempsheetname
            Catch ex As Exception
            End Try
            ' Only row 1 is scanned, across the used-range width; with an empty grid the outer
            ' loop runs zero times and the copy is left unchanged.
            Dim ColumnsCounts As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange().Columns().Count()
            Dim RowCounts As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange().Rows().Count()
            Try
                ' The grid is the outer loop, so a heading renamed by an earlier grid row can be
                ' matched again by a later one: rows A to B and then B to C turn heading A into C.
                For i As Integer = 0 To dgv_renameColumns.Rows.Count - 1
                    For col As Integer = 1 To ColumnsCounts
                        Dim strCellValue As String = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value)
                        ' Cells(2) holds the original header text set on check, and Cells(0) the
                        ' new name typed by the user; every header equal to the original is
                        ' renamed, duplicates included. Rows with no new name are skipped.
                        If strCellValue = dgv_renameColumns.Rows(i).Cells(2).Value AndAlso Convert.ToString(dgv_renameColumns.Rows(i).Cells(0).Value) <> "" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = dgv_renameColumns.Rows(i).Cells(0).Value.ToString()
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes ExtractDt to a new sheet at the end of the workbook, with bold headings in row 1 and
    ''' values from row 2, then autofits and saves.
    ''' </summary>
    Protected Sub AddDataToExcel(ByVal ExtractDt As DataTable)
        Try
            Dim strtempsheetname As String
            strtempsheetname = Nothing

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ''Create new sheet and add data
            Dim selectedsheetname = Globals.ThisAddIn.Application.ActiveSheet.name

            ' Adding after the last sheet puts the new sheet at the end and makes it active, so
            ' the writes below land on it and not on the sheet that was selected.
            Globals.ThisAddIn.Application.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.WorkSheets(Globals.ThisAddIn.Application.ActiveWorkbook.WorkSheets.Count), Type:=Excel.XlSheetType.xlWorksheet)

            Try
                strtempsheetname = ListOfSheetNames("Temp")
                Globals.ThisAddIn.Application.ActiveSheet.name = strtempsheetname
            Catch ex As Exception
            End Try

            ' Columns added by name only are string-typed, so every value is copied as text
            ' through ToString, and a DBNull becomes an empty string.
            Dim dt As New DataTable() 'To store temp data and manipulate
            'Create Columns of data
            For Each col As DataColumn In ExtractDt.Columns
                dt.Columns.Add(col.ColumnName)
                ' The caption, not the column name, is written as the heading, so "#" in a source
                ' name shows as "." on the sheet while row lookups keep the original name.
                dt.Columns(col.ColumnName).Caption = col.ColumnName.Replace("#", ".")
            Next

            'Add Data rows
            For Each row As DataRow In ExtractDt.Rows()
                Dim r As DataRow = dt.NewRow()
                For Each col As DataColumn In dt.Columns
                    r(col.ColumnName) = row(col.ColumnName).ToString()
                Next
                dt.Rows.Add(r)
            Next
            Dim dv As New DataView()
            dv = dt.DefaultView
            ' The default view has no sort or filter set, so the copied table keeps the rows in
            ' their original order.
            Dim tempdt As DataTable = dv.ToTable()
            Dim colCount As Integer = 0
            Dim rowCount As Integer = 0

            Dim baDate As Date = Nothing
            Dim baDateStr As String = Nothing

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            ' Headings go in row 1 from column A, which is why data rows are written at rowCount +
            ' 1.
            For Each col As DataColumn In tempdt.Columns
                colCount += 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colCount) = col.Caption
            Next
            For Each ardr As DataRow In tempdt.Rows()
                rowCount = rowCount + 1
                colCount = 0
                For Each col As DataColumn In tempdt.Columns
                    Dim myDate As Date = Nothing
                    Dim myDateStr As String = ""
                    colCount += 1
                    ' Only a column named exactly "Date" gets date handling. Its text is converted
                    ' back to a Date and turned into an OLE Automation serial; if that conversion
                    ' fails, myDateStr stays empty and the cell is written blank.
                    If col.ColumnName = "Date" Then
                        Try
                            myDate = ardr(col.ColumnName)
                            myDateStr = myDate.ToOADate().ToString
                        Catch ex As Exception
                        End Try
                        ' The serial string is written under General format so Excel stores it as
                        ' a number, and the dd-MM-yyyy format applied afterwards shows that number
                        ' as a date.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).NumberFormat = "General"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount) = myDateStr
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount).NumberFormat = "dd-MM-yyyy"
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCount + 1, colCount) = ardr(col.ColumnName)
                    End If
                Next
            Next

            'Deselect all rows and position cell to A1
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()

            ' The save happens only on success; the error path ends the progress display and shows
            ' the message without saving.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            EndPrb()

        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Frm_ConfigureAndCreate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Restores the application flags that the apply methods turn off, whichever way the form
        ' is closed.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_ConfigureAndCreate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists are filled before the tab pages are removed, so their contents are ready
        ' whenever a tab is added back.
        loadcolumndetails()
        loadconfigSettings()

        Try
            ' Every operation tab starts hidden; Tab_FixDate returns through
            ' chk_FixDateWithCorrectFormat, and removal errors are ignored.
            TabControl1.TabPages.Remove(Tab_CombineColumns)
            TabControl1.TabPages.Remove(Tab_RenameColumns)
            TabControl1.TabPages.Remove(Tab_TotalMultipleColumns)
            TabControl1.TabPages.Remove(Tab_TotalMultipleRows)
            TabControl1.TabPages.Remove(Tab_DeleteColumns)
            TabControl1.TabPages.Remove(Tab_FixDate)
        Catch ex As Exception
        End Try


        Me.Focus()
    End Sub

    Protected Sub loadcolumndetails()
        ' Clearing first keeps a reload from duplicating entries.
        chkl_selectColumnstoCombine.Items.Clear()
        chkl_TotalColumns.Items.Clear() : chkl_RenameColumns.Items.Clear() : chkl_ColumnsToBeAdded.Items.Clear() : chkl_DeleteSelectedColumns.Items.Clear()
        cb_SumRowsBasedOn.Items.Clear()
        chkl_DateColumnsToBeFixed.Items.Clear()


        WINCER_PF.processThread.Show("Reading Worksheet...Please wait")

        ' The lists are built from gCFOrderFields after LoadGlobalVariables runs; the progress
        ' message shown above is ended by EndPrb once the loop finishes.
        LoadGlobalVariables()
        Dim loopcnt As Integer = gCFOrderFields.Count - 1
        For i As Integer = 0 To loopcnt
            chkl_selectColumnstoCombine.Items.Add(gCFOrderFields(i).ToString)

            ' Only fields also found in gCFNum go to the two totalling lists, so non-numeric
            ' headings can't be picked for summing. Every other list gets every field, in
            ' gCFOrderFields order.
            If gCFNum.Contains(gCFOrderFields(i).ToString) Then
                chkl_TotalColumns.Items.Add(gCFOrderFields(i).ToString) : chkl_ColumnsToBeAdded.Items.Add(gCFOrderFields(i).ToString)

            End If
            chkl_RenameColumns.Items.Add(gCFOrderFields(i).ToString)
            cb_SumRowsBasedOn.Items.Add(gCFOrderFields(i).ToString)
            chkl_DeleteSelectedColumns.Items.Add(gCFOrderFields(i).ToString)
            chkl_DateColumnsToBeFixed.Items.Add(gCFOrderFields(i).ToString)
        Next
        EndPrb()

    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub cb_CombineWith_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_CombineWith.SelectedIndexChanged
        ' "Others" shows the free-text delimiter box, and any other choice hides it again.
        If cb_CombineWith.SelectedItem = "Others" Then
            txt_others.Visible = True
        Else
            txt_others.Visible = False
        End If
    End Sub

    Private Sub btn_CombineColumnsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CombineColumnsNew.Click
        Try
            ' / Making Sure Entred Text Is Unique - So If Datagridview Column Not Contains Entered Column
            If gCFOrderFields.Contains(txt_ColumnName.Text) Then
                MessageBox.Show("Column name already exists in the selected sheet...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If dgv_combineColumns.Rows.Count > 0 Then
                For R As Integer = 0 To dgv_combineColumns.RowCount - 1
                    If dgv_combineColumns.Rows(R).Cells.Item("NewColumnName").Value = txt_ColumnName.Text Then
                        MessageBox.Show("Column name already exists in the newly combined columns...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
            End If
            ' / Checked Items Assing TO [strSelectedColumns]
            Dim strSelectedColumns As String
            strSelectedColumns = Nothing
            ' Checked names are joined with "$", which Combinecolumns splits on. For checked Name
            ' and City the loop builds "$Name$City", and TrimStart leaves "Name$City".
            For i As Integer = 0 To chkl_selectColumnstoCombine.CheckedItems.Count - 1
                strSelectedColumns += "$" & chkl_selectColumnstoCombine.CheckedItems(i).ToString()
            Next
            strSelectedColumns = strSelectedColumns.TrimStart("$")
            If cb_CombineWith.SelectedItem Is Nothing Then
                MessageBox.Show("Please select a delimiter.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' / Adding Datas To New DGV
            dgv_combineColumns.Rows.Add()
            dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("ColumnNames").Value = strSelectedColumns
            dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("NewColumnName").Value = txt_ColumnName.Text ' ColumnName
            ' OtherDelim marks the delimiter as typed text, so Combinecolumns uses it verbatim
            ' even if it reads "None" or "Space".
            If cb_CombineWith.SelectedItem = "Others" Then
                dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value = txt_others.Text
                dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = "Yes"
            Else
                dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value = cb_CombineWith.SelectedItem.ToString()
                dgv_combineColumns.Rows.Item(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = ""
            End If
            ' / Clearing Inputs
            UnSelectAll(chkl_selectColumnstoCombine)
            cb_CombineWith.SelectedItem = Nothing
            txt_ColumnName.Text = ""
            txt_others.Text = ""
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkl_ColumnsToBeAdded_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkl_ColumnsToBeAdded.ItemCheck
        ' / Adding To DGV When Checking Item In [chkl_ColumnsToBeAdded]
        If e.NewValue = CheckState.Checked Then
            Dim rowIndex As Integer = e.Index
            dgv_TotalMultipleRows.Rows.Add()
            dgv_TotalMultipleRows.Rows.Item(dgv_TotalMultipleRows.Rows.Count - 1).Cells(2).Value = rowIndex
            dgv_TotalMultipleRows.Rows.Item(dgv_TotalMultipleRows.Rows.Count - 1).Cells(1).Value = chkl_ColumnsToBeAdded.Items(rowIndex).ToString
        ElseIf e.NewValue = CheckState.Unchecked Then
            Dim UnCheckedIndex As Integer = e.Index
            ' Unchecking removes every row with that index; walking backwards keeps RemoveAt from
            ' shifting rows not yet visited.
            For Row As Integer = dgv_TotalMultipleRows.Rows.Count - 1 To 0 Step -1
                If dgv_TotalMultipleRows.Rows(Row).Cells(2).Value = UnCheckedIndex Then
                    dgv_TotalMultipleRows.Rows.RemoveAt(Row)
                End If
            Next
        End If
    End Sub

    Private Sub dgv_TotalMultipleRows_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_TotalMultipleRows.CellClick
        ' Header clicks have a RowIndex of -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub
        Dim RowIndex As Integer = e.RowIndex
        ' The stored index selects the matching list item, which ties the grid row back to its
        ' source column.
        Dim CheckedIndex As Integer = dgv_TotalMultipleRows.Rows(RowIndex).Cells(2).Value
        chkl_ColumnsToBeAdded.SelectedIndex = CheckedIndex
    End Sub


    Private Sub chkl_RenameColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkl_RenameColumns.ItemCheck
        ' / Adding To DGV When Checking Item In [chkl_RenameColumns]
        If e.NewValue = CheckState.Checked Then
            Dim rowIndex As Integer = e.Index
            dgv_renameColumns.Rows.Add()
            dgv_renameColumns.Rows.Item(dgv_renameColumns.Rows.Count - 1).Cells(1).Value = rowIndex
            dgv_renameColumns.Rows.Item(dgv_renameColumns.Rows.Count - 1).Cells(2).Value = chkl_RenameColumns.Items(rowIndex).ToString
        ElseIf e.NewValue = CheckState.Unchecked Then
            Dim UnCheckedIndex As Integer = e.Index
            For Row As Integer = dgv_renameColumns.Rows.Count - 1 To 0 Step -1
                If dgv_renameColumns.Rows(Row).Cells(1).Value = UnCheckedIndex Then
                    dgv_renameColumns.Rows.RemoveAt(Row)
                End If
            Next
        End If
    End Sub

    Private Sub dgv_renameColumns_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_renameColumns.CellClick
        If e.RowIndex < 0 Then Exit Sub
        ' Cell 0 is made editable on click so the user can type the new name for that row.
        dgv_renameColumns.Rows.Item(e.RowIndex).Cells(0).ReadOnly = False
        Dim RowIndex As Integer = e.RowIndex
        Dim CheckedIndex As Integer = dgv_renameColumns.Rows(RowIndex).Cells(1).Value
        chkl_RenameColumns.SelectedIndex = CheckedIndex
    End Sub

    Private Sub chk_SelectAllCombineColumns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SelectAllCombineColumns.CheckedChanged
        If chk_SelectAllCombineColumns.Checked = True Then
            SelectAll(chkl_selectColumnstoCombine)
        Else
            UnSelectAll(chkl_selectColumnstoCombine)
        End If
    End Sub

    Private Sub chk_FixDateWithCorrectFormat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_FixDateWithCorrectFormat.CheckedChanged
        ' The tab is removed before it is added so that repeated checks never show it twice, and
        ' it is then selected so the user lands on it.
        If chk_FixDateWithCorrectFormat.Checked = True Then
            Try
                TabControl1.TabPages.Remove(Tab_FixDate)
            Catch ex As Exception
            End Try
            TabControl1.TabPages.Add(Tab_FixDate)
            TabControl1.SelectedTab = Tab_FixDate
        Else
            Try
                TabControl1.TabPages.Remove(Tab_FixDate)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Protected Sub loadconfigSettings()
        Try
            Dim con As New OleDbConnection
            Try
                ' The database file is found under pfFolderPath. Each SettingsType row adds its
                ' first field to cb_settingsType, which is appended to, not cleared, here.
                Dim dbProvider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
                con = New OleDbConnection(dbProvider)
                con.Open()

                Dim selectSql As String = ""
                Try
                    selectSql = "Select SettingsType from ConfigAndSave"
                    Dim cmd As New OleDbCommand(selectSql)
                    cmd.Connection = con

                    Dim reader As OleDbDataReader = cmd.ExecuteReader()

                    While reader.Read()
                        cb_settingsType.Items.Add(reader(0))
                    End While
                    ' Close can be called more than once on an OleDbConnection without error, so
                    ' the repeated closes on both paths are harmless.
                    con.Close()
                Catch ex As Exception
                    con.Close()
                End Try
                con.Close()
                ' EndPrb runs both on success and when opening or reading fails.
                EndPrb()


            Catch ex As Exception
                con.Close()
                EndPrb()

            End Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Column number of the row-1 heading equal to ColName on the active sheet, 0 when absent.
    ''' </summary>
    Private Function HeadingColumn(ByVal ColName As String) As Integer
        ' The width comes from UsedRange, and the first match from the left wins, so a duplicated
        ' heading always resolves to its leftmost column.
        Dim colcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count)
        For col As Integer = 1 To colcount
            If CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value) = ColName Then
                Return col
            End If
        Next
        Return 0
    End Function

    ''Combine Columns
    ''' <summary>
    ''' For every row of dgv_combineColumns, adds a column named NewColumnName after the last used
    ''' column, holding the values of the "$"-joined ColumnNames joined by the row's delimiter
    ''' ("None" joins without one, "Space" with a blank, "Others" rows hold the typed text).
    ''' </summary>
    Protected Sub Combinecolumns()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The row count is read once; new columns add no rows, so it stays valid for every
            ' grid row.
            Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            For i As Integer = 0 To dgv_combineColumns.Rows.Count - 1
                Dim delim As String = CStr(dgv_combineColumns.Rows(i).Cells("Delimiter").Value)
                ' The keywords None and Space are translated only for list choices; a typed
                ' delimiter is used as is.
                If CStr(dgv_combineColumns.Rows(i).Cells("OtherDelim").Value) <> "Yes" Then
                    If delim = "None" Then delim = ""
                    If delim = "Space" Then delim = " "
                End If
                Dim srcCols As New List(Of Integer)
                For Each colName As String In CStr(dgv_combineColumns.Rows(i).Cells("ColumnNames").Value).Split("$"c)
                    Dim c As Integer = HeadingColumn(colName)
                    ' Names not found on the sheet are dropped, so a combination whose sources are
                    ' all missing yields a column of empty strings.
                    If c > 0 Then srcCols.Add(c)
                    ' With chk_DeleteCombinedColumns set, each source name is queued once in
                    ' columnsToDelete, whether or not it was found on the sheet.
                    If chk_DeleteCombinedColumns.Checked = True AndAlso Not columnsToDelete.Contains(colName) Then
                        columnsToDelete.Add(colName)
                    End If
                Next
                ' This is recomputed on each pass, so each new column lands right after the one
                ' the previous grid row added.
                Dim newCol As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, newCol).Value = CStr(dgv_combineColumns.Rows(i).Cells("NewColumnName").Value)
                ' The column is formatted as text before values go in, so a joined result such as
                ' "007" or "1-2" is not turned into a number or a date.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(newCol).NumberFormat = "@"
                For RoW As Integer = 2 To rowcount
                    Dim parts As New List(Of String)
                    For Each c As Integer In srcCols
                        ' Text gives the value as displayed, so numbers and dates combine in their
                        ' shown format. Blank parts are skipped, so with delimiter "-" and values
                        ' "x", "" and "y" the cell gets "x-y", not "x--y".
                        Dim v As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, c).Text)
                        If v <> "" Then parts.Add(v)
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, newCol).Value = String.Join(delim, parts)
                Next
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try
    End Sub

    ''Total Multiple Columns
    ''' <summary>
    ''' For every row of dgv_TotalMultipleColumns, adds a column named NewColNameMultipleCols after
    ''' the last used column holding, row by row, the sum of the "$"-joined columns; non-numeric
    ''' cells count as 0.
    ''' </summary>
    Protected Sub TotalColumns()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            For i As Integer = 0 To dgv_TotalMultipleColumns.Rows.Count - 1
                Dim srcCols As New List(Of Integer)
                ' Names with no matching heading are skipped and add nothing to the sum.
                For Each colName As String In CStr(dgv_TotalMultipleColumns.Rows(i).Cells("ColNamesTotalMultipleCols").Value).Split("$"c)
                    Dim c As Integer = HeadingColumn(colName)
                    If c > 0 Then srcCols.Add(c)
                Next
                ' Recomputed each pass, so every grid row's total column follows the previous one.
                Dim newCol As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, newCol).Value = CStr(dgv_TotalMultipleColumns.Rows(i).Cells("NewColNameMultipleCols").Value)
                For RoW As Integer = 2 To rowcount
                    Dim total As Double = 0
                    For Each c As Integer In srcCols
                        ' Value, not Text, is summed, and blanks and non-numeric cells add 0. So
                        ' 4, "abc" and 2.5 give 6.5, and a row with no numeric source gets 0.
                        Dim v As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, c).Value
                        If v IsNot Nothing AndAlso IsNumeric(v) Then total += CDbl(v)
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, newCol).Value = total
                Next
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try
    End Sub

    ''Total Multiple Rows
    ''' <summary>
    ''' For every row of dgv_TotalMultipleRows (new name in cell 0, summed column in cell 1), adds a
    ''' column holding on each row the total of the summed column over all rows that share its
    ''' value in the cb_SumRowsBasedOn column. With chkl_DeleteColumnAddedRows the summed columns
    ''' are queued for deletion.
    ''' </summary>
    Protected Sub TotalRows()
        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            ' If the grouping column is not found on the sheet, the method exits before adding any
            ' column or saving.
            Dim keyCol As Integer = HeadingColumn(CStr(cb_SumRowsBasedOn.SelectedItem))
            If keyCol = 0 Then Exit Sub
            For i As Integer = 0 To dgv_TotalMultipleRows.Rows.Count - 1
                Dim srcName As String = CStr(dgv_TotalMultipleRows.Rows(i).Cells(1).Value)
                Dim srcCol As Integer = HeadingColumn(srcName)
                ' A grid row whose summed column is missing from the sheet is skipped, and its
                ' name is not queued for deletion.
                If srcCol = 0 Then Continue For
                If chkl_DeleteColumnAddedRows.Checked = True AndAlso Not columnsToDelete.Contains(srcName) Then
                    columnsToDelete.Add(srcName)
                End If
                ' The first pass totals the summed column per key, and the second writes each
                ' row's group total. With keys N, S, N and amounts 5, 3, 2, the totals are N=7 and
                ' S=3, and the new column reads 7, 3, 7.
                Dim totals As New Dictionary(Of String, Double)
                For RoW As Integer = 2 To rowcount
                    ' Keys use the displayed text, so equal values shown in different formats fall
                    ' into different groups, and blank keys form one group of their own.
                    Dim key As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, keyCol).Text)
                    Dim v As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, srcCol).Value
                    If Not totals.ContainsKey(key) Then totals(key) = 0
                    If v IsNot Nothing AndAlso IsNumeric(v) Then totals(key) += CDbl(v)
                Next
                Dim newCol As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count) + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, newCol).Value = CStr(dgv_TotalMultipleRows.Rows(i).Cells(0).Value)
                For RoW As Integer = 2 To rowcount
                    Dim key As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, keyCol).Text)
                    ' Every key read here was added in the first pass from the same unchanged
                    ' cells, so the lookup cannot miss.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(RoW, newCol).Value = totals(key)
                Next
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try
    End Sub
End Class
