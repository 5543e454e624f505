''' <summary>
''' Sets the font name and size of the grid on the active sheet.
''' </summary>
Public Class FrmFont_Dlg

    Private Sub FrmFont_Dlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cbo_FontName.Items.Clear()
        For Each family As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            Cbo_FontName.Items.Add(family.Name)
        Next
        Try
            ' Reading the font can fail, for example with no active sheet; any error is ignored,
            ' leaving the list unselected and the size at its default.
            Dim current As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Font
            If Cbo_FontName.Items.Contains(CStr(current.Name & "")) Then Cbo_FontName.SelectedItem = CStr(current.Name)
            ' The sheet's size is clamped into the control's range, so a size above Maximum shows
            ' as Maximum.
            If IsNumeric(current.Size) Then Nud_FontSize.Value = Math.Max(Nud_FontSize.Minimum, Math.Min(Nud_FontSize.Maximum, CDec(current.Size)))
        Catch ex As Exception
        End Try
        ' Falls back to the first installed family when the sheet's font is not in the list.
        If Cbo_FontName.SelectedIndex < 0 AndAlso Cbo_FontName.Items.Count > 0 Then Cbo_FontName.SelectedIndex = 0
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Try
            Dim fnt As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Font
            ' Text is used, so a name typed into the box is applied as well.
            fnt.Name = Cbo_FontName.Text
            fnt.Size = CDbl(Nud_FontSize.Value)
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Catch ex As Exception
            ' On an error the message is shown, and the form still closes.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
