' Validates the options chosen on the configure-and-create form, turns each enabled option into
' flat text fields, and inserts them as one row into the ConfigAndSave table of an Access
' database. The click handler first checks each checked option in turn and stops with a message at
' the first missing input. It then builds the text: lists joined with "*" or "$", "Yes" flags for
' enabled options, and grid rows that accumulate across saves in dgv_combineColumns and
' dgv_TotalMultipleColumns. Finally the 23 values are bound by position to the INSERT, and options
' left unset are stored as empty text.
Imports System.Data.OleDb

Partial Public Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run before any grid row is added or any database work starts, so an early Exit
    ''' Sub leaves the grids and the database unchanged; the one exception is columnsToDelete, which
    ''' the column-total check fills partway through validation.
    ''' </summary>
    Private Sub btn_SaveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_SaveConfiguration.Click
        If chk_CombineColumns.Checked Then

            If chkl_selectColumnstoCombine.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select columns to be combined", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            ' A blank delimiter selection stops the save; when "Others" is picked, the text in
            ' txt_others is used later instead, and that box is not checked here.
            If cb_CombineWith.SelectedItem = "" Then
                MessageBox.Show("Please select delimiter with which the columns to be combined", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            If txt_ColumnName.Text = "" Then
                MessageBox.Show("Please enter the new column name for the combined column", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
        End If

        If chk_TotalMultipleColumns.Checked Then
            If chkl_TotalColumns.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select columns to be Summed", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            If txt_TotalColName.Text = "" Then
                MessageBox.Show("Please enter the new column name for the Result column", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            If chk_DeleteColumnAddedColumns.Checked Then
                ' Adds each checked total column to columnsToDelete at this point, ahead of the
                ' remaining checks.
                For i = 0 To chkl_TotalColumns.CheckedItems.Count - 1
                    columnsToDelete.Add(chkl_TotalColumns.CheckedItems(i).ToString)
                Next
            End If
        End If

        If chk_TotalMutipleRows.Checked Then
            If cb_SumRowsBasedOn.SelectedItem = "" Then
                MessageBox.Show("Please select columns based on which the rows are to be added.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            If chkl_ColumnsToBeAdded.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select columns to be Added", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            ' Every row of the grid must have a new column name in its first cell; the first blank
            ' one stops the save.
            For i = 0 To dgv_TotalMultipleRows.Rows.Count - 1
                If dgv_TotalMultipleRows.Rows(i).Cells(0).Value = "" Then
                    MessageBox.Show("Please enter new column name for the selected columns.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Next
        End If
        If chk_RenameColumns.Checked Then
            If chkl_RenameColumns.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select columns to be Renamed", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
            ' The same rule applies to the rename grid: the first row with a blank first cell
            ' stops the save.
            For i = 0 To dgv_renameColumns.Rows.Count - 1
                If dgv_renameColumns.Rows(i).Cells(0).Value = "" Then
                    MessageBox.Show("Please enter new column name for the selected columns to be Renamed", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Next
        End If
        If chk_DeleteSelectedColumns.Checked Then
            If chkl_DeleteSelectedColumns.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select columns to be deleted.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
        End If
        If chk_FixDateWithCorrectFormat.Checked Then
            If chkl_DateColumnsToBeFixed.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select Date columns which needs to be Fixed.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End If
        End If
        ' Each variable maps to one database column; an option that is not enabled leaves its
        ' variables Nothing, which the insert later turns into empty text.
        Dim SettingsType As String = Nothing
        Dim CombineColumns As String = Nothing
        Dim SelectedColumnstoCombine As String = Nothing

        Dim ColumnDelimiter As String = Nothing
        Dim NewColumnNameCombinedCol As String = Nothing
        Dim OtherDelimiter As String = Nothing
        Dim DeleteColumnYesOrNoCombinedCol As String = Nothing
        Dim TotalMultipleColumns As String = Nothing
        Dim SelectedColumnsToAdd As String = Nothing
        Dim NewColumnNameMultiCollAdd As String = Nothing
        Dim DeleteColYesNoMultiColAdd As String = Nothing
        Dim TotalMultipleRows As String = Nothing
        Dim SumBasedOnColumns As String = Nothing
        Dim SelectedColumnsToAddRow As String = Nothing
        Dim DeleteColYesNoMultiRow As String = Nothing
        Dim DeleteSelectedColumns As String = Nothing
        Dim SelectedColToDelete As String = Nothing
        Dim FixDate As String = Nothing
        Dim SelectedColsToFixDate As String = Nothing
        Dim RemoveEmptyCols As String = Nothing
        Dim RemoveEmptyRows As String = Nothing
        Dim RenameColumns As String = Nothing
        Dim selectedColToRename As String = Nothing

        Try
            SettingsType = txt_SettingsType.Text

        Catch ex As Exception

        End Try

        ' Each option is serialized in its own Try, so an exception in one section is swallowed
        ' and leaves that section's remaining values Nothing without stopping the other sections
        ' or the save.
        Try
            If chk_CombineColumns.Checked Then
                Try
                    Dim strCheckboxItems As String = Nothing

                    ' Starting from Nothing works because VB string concatenation treats Nothing
                    ' as empty, so checked A and B give "$A$B", and TrimStart then leaves "A$B".
                    For i = 0 To chkl_selectColumnstoCombine.CheckedItems.Count - 1
                        strCheckboxItems = strCheckboxItems + "$" + chkl_selectColumnstoCombine.CheckedItems(i).ToString

                    Next
                    strCheckboxItems = strCheckboxItems.TrimStart("$"c)
                    ' A new row is appended on every save, so the grid keeps earlier combine
                    ' definitions and the loops below serialize all of them, not just this one.
                    dgv_combineColumns.Rows.Add()
                    dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("ColumnNames").Value = strCheckboxItems
                    dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("NewColumnName").Value = txt_ColumnName.Text
                    ' For "Others", the free-text delimiter is stored and the row is flagged "Yes"
                    ' so a custom delimiter can be told apart from a listed one.
                    If cb_CombineWith.SelectedItem = "Others" Then
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value = txt_others.Text
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = "Yes"
                    Else
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("Delimiter").Value = cb_CombineWith.SelectedItem.ToString
                        dgv_combineColumns.Rows(dgv_combineColumns.Rows.Count - 1).Cells("OtherDelim").Value = ""

                    End If

                Catch ex As Exception

                End Try


                CombineColumns = "Yes"

                Try

                    ' Rows are joined with "*" on top of the "$" inside each row; rows "A$B" and
                    ' "C$D" give "A$B*C$D".
                    For i As Integer = 0 To dgv_combineColumns.RowCount - 1
                        SelectedColumnstoCombine = SelectedColumnstoCombine + "*" + dgv_combineColumns.Rows(i).Cells(0).Value.ToString
                    Next
                    SelectedColumnstoCombine = SelectedColumnstoCombine.TrimStart("*"c)

                Catch ex As Exception

                End Try
                ' Cells are read by position: cell 3 holds the custom-delimiter flag and cell 1
                ' the delimiter. OtherDelimiter becomes "Yes" if any row carries the flag, so one
                ' saved flag covers all rows.
                Try
                    For i As Integer = 0 To dgv_combineColumns.RowCount - 1
                        If dgv_combineColumns.Rows(i).Cells(3).Value.ToString = "Yes" Then
                            OtherDelimiter = "Yes"

                        Else

                        End If
                        ' Each delimiter is prefixed with the letter "d" as a separator; rows ","
                        ' and ";" build "d,d;".
                        ColumnDelimiter = ColumnDelimiter + "d" + dgv_combineColumns.Rows(i).Cells(1).Value.ToString
                    Next
                    ' Substring(1) drops exactly the first "d", giving ",d;"; TrimStart would also
                    ' strip a delimiter made of "d" characters. With no rows the value is still
                    ' Nothing, Substring throws, and the catch leaves it Nothing.
                    ColumnDelimiter = ColumnDelimiter.Substring(1)

                Catch ex As Exception

                End Try
                Try
                    For i As Integer = 0 To dgv_combineColumns.RowCount - 1
                        ' New names are joined with "$", unlike the "*" used between row lists, so
                        ' rows named Full and Addr give "Full$Addr".
                        NewColumnNameCombinedCol = NewColumnNameCombinedCol + "$" + dgv_combineColumns.Rows(i).Cells(2).Value.ToString
                    Next
                    NewColumnNameCombinedCol = NewColumnNameCombinedCol.TrimStart("$"c)
                Catch ex As Exception

                End Try


                If chk_DeleteCombinedColumns.Checked Then
                    DeleteColumnYesOrNoCombinedCol = "Yes"
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If chk_TotalMultipleColumns.Checked Then
                Try
                    Dim strCheckboxItems As String = Nothing

                    For i = 0 To chkl_TotalColumns.CheckedItems.Count - 1
                        strCheckboxItems = strCheckboxItems + "$" + chkl_TotalColumns.CheckedItems(i).ToString

                    Next
                    strCheckboxItems = strCheckboxItems.TrimStart("$"c)
                    ' As with the combine grid, each save appends a row here, and the loops below
                    ' serialize every row the grid holds.
                    dgv_TotalMultipleColumns.Rows.Add()
                    dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("ColNamesTotalMultipleCols").Value = strCheckboxItems
                    dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("NewColNameMultipleCols").Value = txt_TotalColName.Text

                Catch ex As Exception

                End Try
                Try
                    TotalMultipleColumns = "Yes"
                    Try
                        ' Rows "A$B" and "C$D" give "A$B*C$D", and new names Sum1 and Sum2 give
                        ' "Sum1*Sum2", so the nth entry of each list belongs to the same grid row.
                        For i As Integer = 0 To dgv_TotalMultipleColumns.RowCount - 1
                            SelectedColumnsToAdd = SelectedColumnsToAdd + "*" + dgv_TotalMultipleColumns.Rows(i).Cells(0).Value.ToString
                        Next
                        SelectedColumnsToAdd = SelectedColumnsToAdd.TrimStart("*"c)

                    Catch ex As Exception

                    End Try
                    Try
                        For i As Integer = 0 To dgv_TotalMultipleColumns.RowCount - 1
                            NewColumnNameMultiCollAdd = NewColumnNameMultiCollAdd + "*" + dgv_TotalMultipleColumns.Rows(i).Cells(1).Value.ToString
                        Next
                        NewColumnNameMultiCollAdd = NewColumnNameMultiCollAdd.TrimStart("*"c)

                    Catch ex As Exception

                    End Try
                    If chk_DeleteColumnAddedColumns.Checked Then
                        DeleteColYesNoMultiColAdd = "Yes"
                    End If
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
        Try
            If chk_TotalMutipleRows.Checked Then
                TotalMultipleRows = "Yes"
                Try
                    SumBasedOnColumns = cb_SumRowsBasedOn.SelectedItem.ToString

                    For i As Integer = 0 To dgv_TotalMultipleRows.Rows.Count - 1

                        ' Each row becomes cell 0 and cell 1 joined by "-", and rows are joined
                        ' with "*", e.g. "Total-Amount*Count-Qty".
                        SelectedColumnsToAddRow = SelectedColumnsToAddRow + "*" + dgv_TotalMultipleRows.Rows(i).Cells(0).Value.ToString + "-" + dgv_TotalMultipleRows.Rows(i).Cells(1).Value.ToString
                    Next
                    SelectedColumnsToAddRow = SelectedColumnsToAddRow.TrimStart("*"c)
                    ' The delete flag for row totals reads the same chk_DeleteColumnAddedColumns
                    ' checkbox as the column-total option.
                    If chk_DeleteColumnAddedColumns.Checked Then
                        DeleteColYesNoMultiRow = "Yes"
                    End If
                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

        End Try
        Try
            If chk_DeleteSelectedColumns.Checked Then
                DeleteSelectedColumns = "Yes"
                ' Checked names are joined with "*", so Col1 and Col2 give "Col1*Col2" after the
                ' leading "*" is trimmed.
                For i = 0 To chkl_DeleteSelectedColumns.CheckedItems.Count - 1

                    SelectedColToDelete = SelectedColToDelete + "*" + chkl_DeleteSelectedColumns.CheckedItems(i).ToString

                Next
                SelectedColToDelete = SelectedColToDelete.TrimStart("*"c)
            End If
        Catch ex As Exception

        End Try
        Try
            If chk_FixDateWithCorrectFormat.Checked Then
                FixDate = "Yes"
                ' Same "*" joining as the delete list, applied to the date columns.
                For i = 0 To chkl_DateColumnsToBeFixed.CheckedItems.Count - 1

                    SelectedColsToFixDate = SelectedColsToFixDate + "*" + chkl_DateColumnsToBeFixed.CheckedItems(i).ToString

                Next
                SelectedColsToFixDate = SelectedColsToFixDate.TrimStart("*"c)
            End If

        Catch ex As Exception

        End Try
        Try
            If chk_RenameColumns.Checked Then
                RenameColumns = "Yes"
                For i As Integer = 0 To dgv_renameColumns.Rows.Count - 1
                    ' Each row is saved as "new name-column", and rows are joined with "*".
                    selectedColToRename = selectedColToRename + "*" + dgv_renameColumns.Rows(i).Cells(0).Value.ToString + "-" + dgv_renameColumns.Rows(i).Cells(2).Value.ToString
                Next
                ' With rows (Net, Amount) and (Code, Id) in cells 0 and 2, this leaves
                ' "Net-Amount*Code-Id".
                selectedColToRename = selectedColToRename.TrimStart("*"c)
            End If
        Catch ex As Exception

        End Try
        ' These two options carry only a "Yes" flag and need no column list.
        If chk_RemoveColumnsWithBlankRows.Checked Then
            RemoveEmptyCols = "Yes"
        End If
        If chk_RemoveBlanRowsWithNoVAlues.Checked Then
            RemoveEmptyRows = "Yes"
        End If

        Try
            Dim Strconn As String
            Dim con As New OleDbConnection
            Try
                ' The database is an Access .mdb file under the WINCER\T_CAAT subfolder of
                ' GlobalVariable1.pfFolderPath, opened through the ACE OLEDB 12.0 provider, which
                ' must be installed on the machine.
                Strconn = _
                      "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
                    & GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\" + "E2TDB.mdb" + ";" _
                    & "Jet OLEDB:Database Password=" + "" + ";"
                con = New OleDbConnection(Strconn)
                con.Open()
                Dim INSERT_QRY As String = ""

                Try

                    ' OleDb binds "?" placeholders by position, not by name, so these 23 column
                    ' names must stay in the same order as the value array below; adding a column
                    ' means adding a placeholder and an array entry at the matching place.
                    INSERT_QRY = "Insert Into [ConfigAndSave] (SettingsType,CombineColumns ,SelectedColumnstoCombine ,ColumnDelimiter ,NewColumnNameCombinedCol,OtherDelimiter ,DeleteColumnYesOrNoCombinedCol ,TotalMultipleColumns ,SelectedColumnsToAdd ,NewColumnNameMultiCollAdd ,DeleteColYesNoMultiColAdd ,TotalMultipleRows ,SumBasedOnColumns ,SelectedColumnsToAddRow ,DeleteColYesNoMultiRow ,DeleteSelectedColumns ,SelectedColToDelete ,FixDate ,SelectedColsToFixDate ,RemoveEmptyCols, RemoveEmptyRows,RenameColumns,selectedColToRename) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    Dim command As New OleDbCommand(INSERT_QRY, con)
                    For Each paramValue As String In New String() {SettingsType, CombineColumns, SelectedColumnstoCombine, ColumnDelimiter, NewColumnNameCombinedCol, OtherDelimiter, DeleteColumnYesOrNoCombinedCol, TotalMultipleColumns, SelectedColumnsToAdd, NewColumnNameMultiCollAdd, DeleteColYesNoMultiColAdd, TotalMultipleRows, SumBasedOnColumns, SelectedColumnsToAddRow, DeleteColYesNoMultiRow, DeleteSelectedColumns, SelectedColToDelete, FixDate, SelectedColsToFixDate, RemoveEmptyCols, RemoveEmptyRows, RenameColumns, selectedColToRename}
                        ' If() turns Nothing into empty text, so every placeholder receives a
                        ' string value and options that were not enabled are stored as empty text.
                        command.Parameters.AddWithValue("?", If(paramValue, ""))
                    Next
                    command.ExecuteNonQuery()
                    command.Cancel()

                    MessageBox.Show("Configuration has been saved.")
                Catch ex As Exception
                    ' An insert failure is handled here, so the outer catch and its database
                    ' message are reached only if building or opening the connection fails.
                    MessageBox.Show("Could not save configuration. Please check selected fields.")
                Finally
                    con.Close()

                End Try
                ' Closing again after the Finally is harmless, since Close on an already closed
                ' OleDbConnection does not throw; EndPrb runs on both this path and the failure
                ' path.
                con.Close()
                GlobalVariable1.EndPrb()
            Catch ex As Exception
                ' If the connection string or Open failed, con is either the unopened connection
                ' created earlier or the new one, and Close on either does not throw.
                con.Close()
                GlobalVariable1.EndPrb()
                MessageBox.Show("Could not open the configuration database. Configuration has not been saved.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        Catch ex As Exception

        End Try

    End Sub

End Class
