Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_TransposeSpecial
    Inherits System.Windows.Forms.Form

    ' Sparkline type for SparkLine4RepeatedTrans, set by the caller (Frm_RepeatedTrans).
    Friend WithEvents rb_Lines As New System.Windows.Forms.RadioButton With {.Name = "rb_Lines", .Text = "Line", .Checked = True}
    Friend WithEvents rb_Column As New System.Windows.Forms.RadioButton With {.Name = "rb_Column", .Text = "Column"}
    Friend WithEvents rb_winLoss As New System.Windows.Forms.RadioButton With {.Name = "rb_winLoss", .Text = "Win / Loss"}

    ''' <summary>
    ''' Puts a new first column on the active sheet with one sparkline per row, drawn from the
    ''' numeric columns right of the name column, of the type chosen in rb_Lines/rb_Column/rb_winLoss.
    ''' </summary>
    Public Sub SparkLine4RepeatedTrans()
        Try
            Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
            ws.Columns("A:A").Insert(Shift:=XlDirection.xlToRight)
            ws.Range("A1").Value = "Trend"
            Dim lastRow As Integer = ws.UsedRange.Rows.Count
            Dim lastCol As Integer = ws.UsedRange.Columns.Count
            If lastRow < 2 Or lastCol < 3 Then Exit Sub
            Dim source As String = "C2:" & ConvertToLetter(lastCol) & lastRow
            Dim sparkType As XlSparkType = XlSparkType.xlSparkLine
            If rb_Column.Checked = True Then
                sparkType = XlSparkType.xlSparkColumn
            ElseIf rb_winLoss.Checked = True Then
                sparkType = XlSparkType.xlSparkColumnStacked100
            End If
            ws.Range("A2:A" & lastRow).SparklineGroups.Add(Type:=sparkType, SourceData:=source)
        Catch ex As Exception
        End Try
    End Sub
End Class
