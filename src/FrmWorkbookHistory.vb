''' <summary>
''' Lists the workbooks Excel keeps as recently used and opens the one selected.
''' </summary>
Public Class FrmWorkbookHistory

    ''' <summary>
    ''' Rebuilds the list from Excel's recent-files collection. A COM failure is swallowed, which
    ''' leaves the list empty or partly filled.
    ''' </summary>
    Private Sub FrmWorkbookHistory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lst_Workbooks.Items.Clear()
        Try
            Dim recent As Object = Globals.ThisAddIn.Application.RecentFiles
            ' RecentFiles is indexed from 1 to Count, not from 0.
            For i As Integer = 1 To recent.Count
                Lst_Workbooks.Items.Add(recent(i).Name)
            Next
        Catch ex As Exception
        End Try
        ' Preselects the first entry so OK works without a click. With an empty list nothing is
        ' selected, and OK then returns at once.
        If Lst_Workbooks.Items.Count > 0 Then Lst_Workbooks.SelectedIndex = 0
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click, Lst_Workbooks.DoubleClick
        If Lst_Workbooks.SelectedItem Is Nothing Then Exit Sub
        Dim fileName As String = Lst_Workbooks.SelectedItem.ToString
        ' A missing file or a failed open leaves the dialog open so another entry can be chosen;
        ' only a successful open closes it.
        If Not IO.File.Exists(fileName) Then
            MessageBox.Show("File not found: " & fileName, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Globals.ThisAddIn.Application.Workbooks.Open(fileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
