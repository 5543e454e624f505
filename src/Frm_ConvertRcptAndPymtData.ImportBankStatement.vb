' Supports the bank-statement import steps of this form. Choosing the import option reveals the
' browse controls. The browse button closes any workbook already opened from the path box, then
' shows a file dialog. Accepting a file opens it in the host Excel application, fills the
' worksheet list and sets the class-level Extension, dirName and NewFileName fields. Picking a
' worksheet activates it, then runs the numeric conversion and column loading with screen updating
' off.
Imports System.ComponentModel
Imports System.IO

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    Private Sub Rb_ImportBankStatement_CheckedChanged(sender As Object, e As EventArgs) Handles rb_ImportBankStatement.CheckedChanged
        ' Controls are only enabled here; unchecking this option does not disable them again.
        If rb_ImportBankStatement.Checked = True Then
            TabControl1.Enabled = True
            grp_BrowseData.Visible = True
            btn_DeleteUnwantedRows.Enabled = True
        End If

    End Sub

    Private Sub Btn_BrowsePath_Click(sender As Object, e As EventArgs) Handles btn_BrowsePath.Click
        Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(txt_BrowsePath.Text)).Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
            End Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Excel Files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
            ' The dialog result is ignored because opening happens in the FileOk handler, which
            ' runs only when the user accepts a file.
            OpenFileDialog1.ShowDialog()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub OpenFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles OpenFileDialog1.FileOk
        Try
            Dim ActiveWorkBookname As String = Nothing
            Try
                ActiveWorkBookname = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            txt_BrowsePath.Text = OpenFileDialog1.FileName
            Extension = Path.GetExtension(txt_BrowsePath.Text)
            dirName = Path.GetDirectoryName(txt_BrowsePath.Text)
            NewFileName = txt_BrowsePath.Text
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Opening makes this workbook the active one, so the loop below lists its sheets.
            Globals.ThisAddIn.Application.Workbooks.Open(txt_BrowsePath.Text)
            Try
                cb_worksheets.Items.Clear()
                For Each ws As Object In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    cb_worksheets.Items.Add(ws.Name)
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Clearing the path means the next browse finds no workbook to close.
            txt_BrowsePath.Text = ""
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub Cb_CompanyName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cb_CompanyName.SelectedIndexChanged
        Try
            ' With no selection, SelectedItem is Nothing, ToString throws and the catch ignores
            ' it.
            txt_CompanyName.Text = cb_CompanyName.SelectedItem.ToString
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cb_worksheets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_worksheets.SelectedIndexChanged
        Try
            ' Clearing the list in the FileOk handler can raise this event with nothing selected,
            ' and this check skips that case.
            If cb_worksheets.SelectedItem Is Nothing Then Exit Sub
            Globals.ThisAddIn.Application.Worksheets(cb_worksheets.SelectedItem.ToString).Activate
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ConvertTextFieldToNumeric()
            Loadcolumndetails()
        Catch ex As Exception
            ' Screen updating is turned back on only on this error path.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
