' Three sparkline-type checkboxes (line, column, win/loss) act as parents for the sparkline
' options and two inventory options. Whenever any of them changes and all three end up unchecked,
' the six dependent options are cleared. The three handlers repeat the same logic, so a new
' dependent must be added to each.
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

#Region "UNCHECK SPARKLINES - IF USER UNCHECKS OTHER PARENT BUTTONS"
    Private Sub Chk_SL_Line_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_Line.CheckedChanged
        ' The test only clears options, so checking a parent again never re-checks the options it
        ' cleared.
        If Chk_SL_Line.Checked = False And Chk_SL_Column.Checked = False And Chk_SL_WinLoss.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False

            ' The inventory options are cleared together with the sparkline ones, so they also
            ' need at least one sparkline type checked.
            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If
    End Sub
    Private Sub Chk_SL_Column_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_Column.CheckedChanged
        If Chk_SL_Column.Checked = False And Chk_SL_Line.Checked = False And Chk_SL_WinLoss.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False

            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If
    End Sub
    Private Sub Chk_SL_WinLoss_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_WinLoss.CheckedChanged
        If Chk_SL_WinLoss.Checked = False And Chk_SL_Line.Checked = False And Chk_SL_Column.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False

            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If
    End Sub
#End Region

End Class
