' Applies the caller's date format string to every grid column tagged "D", leaving other columns'
' formats unchanged.
Imports System.Net.Http
Imports WINCER_GRD.GridView
Imports Newtonsoft
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.ComTypes
Imports Newtonsoft.Json

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    Private Sub DateSettings(ByVal DateFormat As String)
        For Each col As DataGridViewColumn In DataGridView1.Columns
            If col.Tag = "D" Then
                ' Only the column's default display format changes, so the underlying cell values
                ' stay the same.
                DataGridView1.Columns(col.Index).DefaultCellStyle.Format = DateFormat
            End If
        Next
    End Sub

End Class
