''' <summary>
''' Trims spaces and removes non-printing characters in the chosen text columns of the active
''' sheet. The columns come from LoadGlobalVariables, which the caller runs first.
''' </summary>
Public Class Frm_TrimAndClean

    Private Sub Frm_TrimAndClean_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Chk_Columns.Items.Clear()
        ' Lists only the gCFOrderFields entries that gCFStr contains, in gCFOrderFields order.
        For i As Integer = 0 To gCFOrderFields.Count - 1
            If gCFStr.Contains(gCFOrderFields(i).ToString) Then Chk_Columns.Items.Add(gCFOrderFields(i).ToString)
        Next
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        For i As Integer = 0 To Chk_Columns.Items.Count - 1
            ' Every item follows the select-all box, so unchecking it also clears items the user
            ' ticked one by one.
            Chk_Columns.SetItemChecked(i, Chk_SelectAll.Checked)
        Next
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        If Chk_Columns.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select the columns.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' An empty selection returns above, before screen updating is switched off.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            Dim lastCol As Integer = ws.UsedRange.Columns.Count
            For c As Integer = 1 To lastCol
                ' Columns are matched by their exact row-1 header text, and a blank header becomes
                ' an empty string. Row 1 itself is never cleaned.
                If Not Chk_Columns.CheckedItems.Contains(CStr(ws.Cells(1, c).Value & "")) Then Continue For
                For r As Integer = 2 To lastRow
                    Dim v As Object = ws.Cells(r, c).Value
                    ' Only string values change, so numbers, dates and empty cells stay as they
                    ' are.
                    If TypeOf v Is String Then
                        ' Control characters go as Excel's CLEAN does; runs of spaces shrink to one
                        ' as with TRIM.
                        Dim cleaned As String = New String(CStr(v).Where(Function(ch) AscW(ch) >= 32).ToArray())
                        ' For example, "  a<tab>b   c " loses the tab, its space runs shrink to
                        ' one, and trimming leaves "ab c".
                        cleaned = System.Text.RegularExpressions.Regex.Replace(cleaned, " {2,}", " ").Trim()
                        If cleaned <> CStr(v) Then ws.Cells(r, c).Value = cleaned
                    End If
                Next
            Next
        Catch ex As Exception
            ' Cells written before the error keep their new text, and the rest are left unchanged.
            MessageBox.Show("Trim And Clean: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Both a finished loop and a caught error reach this line, so screen updating comes back
        ' on before the form closes.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
