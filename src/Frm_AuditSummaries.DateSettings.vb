' Applies the given display format string to each grid column tagged "D", leaving other columns'
' formats unchanged.
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub DateSettings(ByVal DateFormat As String)

        For Each col As DataGridViewColumn In DataGridView1.Columns

            If col.Tag = "D" Then
                ' Columns(col.Index) refers to col itself.
                DataGridView1.Columns(col.Index).DefaultCellStyle.Format = DateFormat
            End If

        Next

    End Sub

End Class
