' Keeps five optional tab pages in step with five check boxes. Checking a box moves its page to
' the end of TabControl1 and selects it. Unchecking a box takes its page out. Each handler touches
' only its own page, so the optional tabs appear in the order their boxes were last checked.
Partial Public Class Frm_ConfigureAndCreate
    Inherits System.Windows.Forms.Form

    Private Sub chk_CombineColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CombineColumns.CheckedChanged
        If chk_CombineColumns.Checked = True Then
            Try
                ' Removing the page before adding it stops a page that is already shown from
                ' appearing twice. Instead it moves to the end. Any exception from the removal is
                ' ignored.
                TabControl1.TabPages.Remove(Tab_CombineColumns)
            Catch ex As Exception
            End Try
            TabControl1.TabPages.Add(Tab_CombineColumns)
            ' Selecting the page shows the user the settings they just enabled.
            TabControl1.SelectedTab = Tab_CombineColumns
        Else
            Try
                ' The page object stays on the form, so checking the box again brings back its
                ' controls as they were left.
                TabControl1.TabPages.Remove(Tab_CombineColumns)
            Catch ex As Exception
            End Try

        End If

    End Sub

    Private Sub chk_RenameColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chk_RenameColumns.CheckedChanged
        If chk_RenameColumns.Checked = True Then
            Try
                TabControl1.TabPages.Remove(Tab_RenameColumns)
            Catch ex As Exception
            End Try
            ' Like the combine page, this goes after any pages that were checked earlier.
            TabControl1.TabPages.Add(Tab_RenameColumns)
            TabControl1.SelectedTab = Tab_RenameColumns
        Else
            Try
                TabControl1.TabPages.Remove(Tab_RenameColumns)
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub chk_TotalMultipleColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chk_TotalMultipleColumns.CheckedChanged
        If chk_TotalMultipleColumns.Checked = True Then
            Try
                TabControl1.TabPages.Remove(Tab_TotalMultipleColumns)
            Catch ex As Exception
            End Try
            ' Add places the page last in the tab row.
            TabControl1.TabPages.Add(Tab_TotalMultipleColumns)
            TabControl1.SelectedTab = Tab_TotalMultipleColumns
        Else
            Try
                TabControl1.TabPages.Remove(Tab_TotalMultipleColumns)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' This uses the same show-or-hide steps, driven by the rows-total box.
    ''' </summary>
    Private Sub chk_TotalMutipleRows_CheckedChanged(sender As Object, e As EventArgs) Handles chk_TotalMutipleRows.CheckedChanged
        If chk_TotalMutipleRows.Checked = True Then
            Try
                TabControl1.TabPages.Remove(Tab_TotalMultipleRows)
            Catch ex As Exception
            End Try
            TabControl1.TabPages.Add(Tab_TotalMultipleRows)
            TabControl1.SelectedTab = Tab_TotalMultipleRows
        Else
            Try
                TabControl1.TabPages.Remove(Tab_TotalMultipleRows)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This uses the same pattern for the delete-columns page.
    ''' </summary>
    Private Sub chk_DeleteSelectedColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chk_DeleteSelectedColumns.CheckedChanged
        If chk_DeleteSelectedColumns.Checked = True Then
            Try
                TabControl1.TabPages.Remove(Tab_DeleteColumns)
            Catch ex As Exception
            End Try
            TabControl1.TabPages.Add(Tab_DeleteColumns)
            TabControl1.SelectedTab = Tab_DeleteColumns
        Else
            Try
                TabControl1.TabPages.Remove(Tab_DeleteColumns)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
