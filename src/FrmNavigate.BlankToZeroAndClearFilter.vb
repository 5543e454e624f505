' Fills blank cells of DataGridView1 with 0, removes rows in which every cell is Nothing, and
' clears all filters of the filter extender on a button click.
Imports System.Windows.Forms

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Private Sub MakeZeroForEmptyCells()

        For Each r As DataGridViewRow In DataGridView1.Rows
            For Each c As DataGridViewCell In r.Cells
                ' Convert.ToString turns Nothing into an empty string, so null cells and
                ' whitespace-only text are both replaced by 0.
                Dim s As String = Convert.ToString(c.Value)
                c.Value = If(String.IsNullOrWhiteSpace(s), 0, c.Value)
            Next
        Next

    End Sub

    Private Sub MakeBlankToZero()

        ' Walks from the last row to the first so that RemoveAt does not shift rows not yet
        ' visited.
        For i As Integer = DataGridView1.Rows.Count - 1 To 0 Step -1
            Dim isEmpty As Boolean = True
            For Each c As DataGridViewCell In DataGridView1.Rows(i).Cells
                If Not IsNothing(c.Value) Then
                    isEmpty = False
                    Exit For
                End If
            Next
            If isEmpty = True Then DataGridView1.Rows.RemoveAt(i)
        Next

    End Sub

    Private Sub ClearFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFilter.Click
        DataGridFilterExtender1.ClearFilters()
    End Sub


End Class
