' Loads one saved settings record into the form's controls and lets the user queue new
' total-column definitions in a grid. When the settings type changes, a row of ConfigAndSave is
' read from an Access database under pfFolderPath. Each "Yes" flag then decides whether its
' section's checkbox, grid rows and checked list items are filled from delimited strings. Lists
' are stored with "*" between grid rows and "$" between column names within a row, the same
' "$"-joined form the add-column button writes into the total-columns grid. Each section runs in
' its own Try block, so a failure in one section does not stop the others.
Partial Public Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form from the ConfigAndSave row whose SettingsType equals the selected combo item.
    ''' All values start as Nothing. If no row matches they stay Nothing, and since VB string
    ''' equality treats Nothing as empty, every "Yes" test below is false and nothing is filled. If
    ''' several rows match, the last row read wins.
    ''' </summary>
    Private Sub cb_selectConfigSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_settingsType.SelectedIndexChanged
        WINCER_PF.processThread.Show("Loading settings...Please wait")
        Dim selectedSettingsName As String = Nothing
        Dim CombineColumns As String = Nothing
        Dim SelectedColumnstoCombine As String = Nothing
        Dim ColumnDelimiter As String = Nothing
        Dim NewColumnNameCombinedCol As String = Nothing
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
        Dim OtherDelimiter As String = Nothing
        Dim cnt As New OleDbConnection
        Try
            ' The database path is built from pfFolderPath. If Open fails here, the outer Catch
            ' shows the error message.
            Dim strdb As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
            cnt = New OleDbConnection(strdb)
            cnt.Open()
            Dim str As String = ""
            Try
                str = "Select CombineColumns ,SelectedColumnstoCombine ,ColumnDelimiter ,NewColumnNameCombinedCol ,OtherDelimiter," &
                    "DeleteColumnYesOrNoCombinedCol ,TotalMultipleColumns ,SelectedColumnsToAdd ,NewColumnNameMultiCollAdd ,DeleteColYesNoMultiColAdd ," &
                    "TotalMultipleRows ,SumBasedOnColumns ,SelectedColumnsToAddRow ,DeleteColYesNoMultiRow ,DeleteSelectedColumns ,SelectedColToDelete ," &
                    "FixDate ,SelectedColsToFixDate ,RemoveEmptyCols, RemoveEmptyRows,RenameColumns,selectedColToRename  from ConfigAndSave where SettingsType = ?"
                Dim cmd As New OleDbCommand(str)
                cmd.Connection = cnt
                ' OLE DB binds "?" placeholders by position, so the parameter name is not used. If
                ' no item is selected, ToString throws here and the inner Catch reports it.
                cmd.Parameters.AddWithValue("@SettingsType", cb_settingsType.SelectedItem.ToString)
                Dim reader As OleDbDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' Reader indexes follow the SELECT list order, so adding or moving a column in
                    ' the query means renumbering every read below.
                    CombineColumns = (reader(0).ToString)
                    SelectedColumnstoCombine = (reader(1).ToString)
                    ColumnDelimiter = (reader(2).ToString)
                    NewColumnNameCombinedCol = (reader(3).ToString)
                    OtherDelimiter = (reader(4).ToString)
                    DeleteColumnYesOrNoCombinedCol = (reader(5).ToString)
                    TotalMultipleColumns = (reader(6).ToString)
                    SelectedColumnsToAdd = (reader(7).ToString)
                    NewColumnNameMultiCollAdd = (reader(8).ToString)
                    DeleteColYesNoMultiColAdd = (reader(9).ToString)
                    TotalMultipleRows = (reader(10).ToString)
                    SumBasedOnColumns = (reader(11).ToString)
                    SelectedColumnsToAddRow = (reader(12).ToString)
                    DeleteColYesNoMultiRow = (reader(13).ToString)
                    DeleteSelectedColumns = (reader(14).ToString)
                    SelectedColToDelete = (reader(15).ToString)
                    FixDate = (reader(16).ToString)
                    SelectedColsToFixDate = (reader(17).ToString)
                    RemoveEmptyCols = (reader(18).ToString)
                    RemoveEmptyRows = (reader(19).ToString)
                    RenameColumns = (reader(20).ToString)
                    selectedColToRename = (reader(21).ToString)

                End While
                ' The connection is closed before any control is touched. Everything after this
                ' works only from the local strings.
                cnt.Close()
            Catch ex As Exception
                cnt.Close()
                ' Exiting here means a failed query leaves every control unchanged.
                EndPrb()
                MessageBox.Show("Unable to load the selected settings." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            txt_SettingsType.Text = cb_settingsType.SelectedItem.ToString
            Try
                ' SelectedColumnstoCombine holds one grid row per "*"-separated entry. Only the
                ' last entry, split on "$", ticks matching items in chkl_selectColumnstoCombine.
                ' For example, "A$B*C$D" adds two rows and checks C and D.
                If CombineColumns = "Yes" Then
                    chk_CombineColumns.Checked = True
                    Try
                        Dim splDel = SelectedColumnstoCombine.Split(New Char() {"*"c})
                        Dim list As List(Of String) = New List(Of String)()
                        For Each s In splDel
                            list.Add(s)
                        Next
                        For i = 0 To list.Count - 1
                            ' Rows are appended without clearing the grid. The delimiter and name
                            ' steps below therefore count back from RowCount to reach the rows
                            ' just added.
                            dgv_combineColumns.Rows.Add()
                            dgv_combineColumns.Rows(dgv_combineColumns.RowCount - 1).Cells(0).Value = list(i)
                            If list.Count - 1 = i Then
                                Dim inc As String() = list(i).Split(New Char() {"$"c})
                                For j As Integer = 0 To chkl_selectColumnstoCombine.Items.Count - 1
                                    If inc.Contains(chkl_selectColumnstoCombine.Items(j).ToString) Then
                                        chkl_selectColumnstoCombine.SetItemChecked(j, True)
                                    End If
                                Next
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Delimiters are split on the character "d" and written to cell 1, aligned
                        ' to the grid's end. With RowCount 5 and 2 pieces, piece 0 goes to row 3
                        ' and piece 1 to row 4. The >= 0 test skips pieces when there are more
                        ' pieces than rows.
                        Dim splDel = ColumnDelimiter.Split(New Char() {"d"c})
                        For i = 0 To splDel.Count - 1
                            If dgv_combineColumns.RowCount - splDel.Count + i >= 0 Then dgv_combineColumns.Rows(dgv_combineColumns.RowCount - splDel.Count + i).Cells(1).Value = splDel(i)
                            ' Only the last delimiter drives the combo. A value that is not among
                            ' its items selects "Others" and is copied into txt_others.
                            If i = splDel.Count - 1 Then
                                If cb_CombineWith.Items.Contains(splDel(i)) Then
                                    cb_CombineWith.SelectedItem = splDel(i)
                                Else
                                    cb_CombineWith.SelectedItem = "Others"
                                    txt_others.Text = splDel(i)
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' New column names are split on "$" and aligned to the grid end in the
                        ' same way. The last name is also placed in txt_ColumnName.
                        Dim splDel = NewColumnNameCombinedCol.Split(New Char() {"$"c})
                        For i = 0 To splDel.Count - 1
                            If dgv_combineColumns.RowCount - splDel.Count + i >= 0 Then dgv_combineColumns.Rows(dgv_combineColumns.RowCount - splDel.Count + i).Cells(2).Value = splDel(i)
                            If i = splDel.Count - 1 Then
                                txt_ColumnName.Text = splDel(i)
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    If DeleteColumnYesOrNoCombinedCol = "Yes" Then chk_DeleteCombinedColumns.Checked = True
                End If
            Catch ex As Exception
            End Try
            Try
                ' Uses the same row and check logic as the combine section. Here the new names are
                ' separated by "*" rather than "$" and go to cell 1.
                If TotalMultipleColumns = "Yes" Then
                    Try
                        chk_TotalMultipleColumns.Checked = True
                        Dim splDel = SelectedColumnsToAdd.Split(New Char() {"*"c})
                        Dim list As List(Of String) = New List(Of String)()
                        For Each s In splDel
                            list.Add(s)
                        Next
                        For i = 0 To list.Count - 1
                            dgv_TotalMultipleColumns.Rows.Add()
                            dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.RowCount - 1).Cells(0).Value = list(i)
                            If list.Count - 1 = i Then
                                Dim inc As String() = list(i).Split(New Char() {"$"c})
                                For j As Integer = 0 To chkl_TotalColumns.Items.Count - 1
                                    If inc.Contains(chkl_TotalColumns.Items(j).ToString) Then
                                        chkl_TotalColumns.SetItemChecked(j, True)
                                    End If
                                Next
                            End If
                        Next
                        Try
                            Dim splDel1 = NewColumnNameMultiCollAdd.Split(New Char() {"*"c})
                            For i = 0 To splDel1.Count - 1
                                ' With RowCount 4 and names "X*Y", X lands in row 2 and Y in row
                                ' 3. Y is also left in txt_TotalColName.
                                If dgv_TotalMultipleColumns.RowCount - splDel1.Count + i >= 0 Then dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.RowCount - splDel1.Count + i).Cells(1).Value = splDel1(i)
                                If i = splDel1.Count - 1 Then
                                    txt_TotalColName.Text = splDel1(i)
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        ' The delete checkbox is only ever set to True here, never cleared. A
                        ' previous selection's tick therefore stays when the loaded value is not
                        ' "Yes".
                        If DeleteColYesNoMultiColAdd = "Yes" Then chk_DeleteColumnAddedColumns.Checked = True
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Try
                ' For row totals, this section sets only the checkbox and the cb_SumRowsBasedOn
                ' selection from the loaded values.
                If TotalMultipleRows = "Yes" Then
                    chk_TotalMutipleRows.Checked = True
                    Try
                        cb_SumRowsBasedOn.SelectedItem = SumBasedOnColumns
                        Dim splDel = SelectedColumnsToAddRow.Split(New Char() {"*"c})
                        Dim list As List(Of String) = New List(Of String)()
                        For Each s In splDel
                            list.Add(s)
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Try
                ' List.Contains compares names exactly and case-sensitively. Stored names with no
                ' matching list item are ignored, and items that were already checked stay
                ' checked.
                If DeleteSelectedColumns = "Yes" Then
                    chk_DeleteSelectedColumns.Checked = True
                    Dim splDel = SelectedColToDelete.Split(New Char() {"*"c})
                    Dim list As List(Of String) = New List(Of String)()
                    For Each s In splDel
                        list.Add(s)
                    Next
                    For k As Integer = 0 To chkl_DeleteSelectedColumns.Items.Count - 1
                        If list.Contains(chkl_DeleteSelectedColumns.Items(k).ToString) Then
                            chkl_DeleteSelectedColumns.SetItemChecked(k, True)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Try
                ' Date columns are ticked with the same exact-match rule as the delete list.
                If FixDate = "Yes" Then
                    chk_FixDateWithCorrectFormat.Checked = True
                    Dim splDel = SelectedColsToFixDate.Split(New Char() {"*"c})
                    Dim list As List(Of String) = New List(Of String)()
                    For Each s In splDel
                        list.Add(s)
                    Next
                    For k As Integer = 0 To chkl_DateColumnsToBeFixed.Items.Count - 1
                        If list.Contains(chkl_DateColumnsToBeFixed.Items(k).ToString) Then
                            chkl_DateColumnsToBeFixed.SetItemChecked(k, True)
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            ' These two flags are outside any inner Try, so an exception here falls to the outer
            ' Catch and its message box.
            If RemoveEmptyCols = "Yes" Then chk_RemoveColumnsWithBlankRows.Checked = True
            If RemoveEmptyRows = "Yes" Then chk_RemoveBlanRowsWithNoVAlues.Checked = True
            ' EndPrb runs on each exit path that follows the Show call: here, in the query's Catch
            ' and in the outer Catch.
            EndPrb()
        Catch ex As Exception
            EndPrb()
            MessageBox.Show("Unable to load the selected settings." & vbCrLf & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row to dgv_TotalMultipleColumns from the checked columns and the typed name,
    ''' then resets those inputs. Each click adds at most one row, and a duplicate name adds none.
    ''' </summary>
    Private Sub btn_NextColumnToAdd_Click(sender As Object, e As EventArgs) Handles btn_NextColumnToAdd.Click
        Try
            ' The name is checked against gCFOrderFields and, once rows exist, against names
            ' already in the grid.
            If gCFOrderFields.Contains(txt_TotalColName.Text) Then
                MessageBox.Show("Column name already exists in the selected sheet...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If dgv_TotalMultipleColumns.Rows.Count > 0 Then
                ' Each existing row's NewColNameMultipleCols cell is compared with the typed name.
                ' The first match shows the message and stops the click.
                For k = 0 To dgv_TotalMultipleColumns.RowCount - 1
                    If dgv_TotalMultipleColumns.Rows(k).Cells.Item("NewColNameMultipleCols").Value = txt_TotalColName.Text Then
                        MessageBox.Show("Column name already exists...Please enter new column name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Next
            End If

            ' Checked names are joined with "$", the form the loader splits at its own "$" step.
            ' Checking A then B builds "$A", then "$A$B", which is trimmed to "A$B". With nothing
            ' checked, SelColNames stays Nothing, TrimStart throws, and the empty Catch ends the
            ' click without adding a row.
            Dim SelColNames As String = Nothing
            For i As Integer = 0 To chkl_TotalColumns.CheckedItems.Count - 1
                SelColNames = SelColNames & "$" & chkl_TotalColumns.CheckedItems(i).ToString
            Next
            SelColNames = SelColNames.TrimStart("$")
            dgv_TotalMultipleColumns.Rows.Add()
            ' Both cells are addressed by column name, so they do not depend on the grid's column
            ' order.
            dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("ColNamesTotalMultipleCols").Value = SelColNames
            dgv_TotalMultipleColumns.Rows(dgv_TotalMultipleColumns.Rows.Count - 1).Cells("NewColNameMultipleCols").Value = txt_TotalColName.Text
            ' Clearing the checks, the name box and the delete flag means the next click starts
            ' from an empty selection.
            UnSelectAll(chkl_TotalColumns)
            txt_TotalColName.Text = ""
            chk_DeleteColumnAddedColumns.Checked = False
        Catch ex As Exception
        End Try

    End Sub

End Class
