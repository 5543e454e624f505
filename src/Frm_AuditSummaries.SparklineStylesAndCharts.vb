' Keeps the sparkline and chart option checkboxes of the audit summary form consistent with each
' other. The three sparkline style boxes act as a gate: once none of them is ticked, every
' sparkline metric box is cleared. Each chart metric handler, when its box is ticked, enables
' Grp_Charts and resets the monthly chart type selection to bar alone. The chart handlers do
' nothing when their box is unticked, so the group stays enabled and bar stays chosen until other
' code changes them.
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chart metric checkboxes declared WithEvents so handlers can be bound with Handles clauses;
    ''' Grp_Charts is the group the chart handlers below enable.
    ''' </summary>
    Friend WithEvents Grp_Charts As GroupBox
    Friend WithEvents Chk_InvTransCBQtyCharts As CheckBox
    Friend WithEvents Chk_PercAllCharts As CheckBox
    Friend WithEvents Chk_NettTransAllCharts As CheckBox
    Friend WithEvents Chk_InvTransCBValueCharts As CheckBox
    Friend WithEvents Chk_PercExp_Charts As CheckBox
    Friend WithEvents Chk_NettTransExpCharts As CheckBox
    Friend WithEvents Chk_NettTransRevCharts As CheckBox

    ''' <summary>
    ''' Runs on every change of the line style box but acts only when all three styles end up
    ''' unticked. For example, unticking Line while Column is still ticked changes nothing. Clearing
    ''' the eight metric boxes ensures no sparkline metric stays selected without a style to draw
    ''' it. Each cleared box raises its own CheckedChanged only if it was ticked before.
    ''' </summary>
    Private Sub Chk_SL_Line_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_Line.CheckedChanged
        If Chk_SL_Line.Checked = False And Chk_SL_Column.Checked = False And Chk_SL_WinLoss.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False
            Chk_PercRevSparkline.Checked = False
            Chk_NettRevSparkline.Checked = False
            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Same rule for the column style box. The three tests are the same set in a different order,
    ''' so whichever style box is unticked last clears the metrics.
    ''' </summary>
    Private Sub Chk_SL_Column_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_Column.CheckedChanged
        If Chk_SL_Column.Checked = False And Chk_SL_Line.Checked = False And Chk_SL_WinLoss.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False
            Chk_PercRevSparkline.Checked = False
            Chk_NettRevSparkline.Checked = False
            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Win/loss counterpart of the same rule. Ticking a style box again does not restore any of the
    ''' metric boxes cleared earlier.
    ''' </summary>
    Private Sub Chk_SL_WinLoss_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SL_WinLoss.CheckedChanged
        If Chk_SL_WinLoss.Checked = False And Chk_SL_Line.Checked = False And Chk_SL_Column.Checked = False Then
            Chk_PercAllSparkline.Checked = False
            Chk_PercExpSparkline.Checked = False
            Chk_NettAllSparkline.Checked = False
            Chk_NettExpSparkline.Checked = False
            Chk_PercRevSparkline.Checked = False
            Chk_NettRevSparkline.Checked = False
            Chk_Inv_CBQty.Checked = False
            Chk_Inv_CBValue.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Ticking this metric enables the chart group and makes bar the only monthly chart type,
    ''' discarding any type chosen before. Unticking it leaves the group enabled and the type
    ''' selection unchanged.
    ''' </summary>
    Private Sub Chk_NettTransAllCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_NettTransAllCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same bar-only reset when the percentage-all metric is ticked.
    ''' </summary>
    Private Sub Chk_PercAllCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_PercAllCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same reset for the closing-balance quantity metric box, as its name stands.
    ''' </summary>
    Private Sub Chk_InvTransCBQtyCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_InvTransCBQtyCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same reset when the expense net metric is ticked.
    ''' </summary>
    Private Sub Chk_NettTransExpCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_NettTransExpCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same reset when the revenue net metric is ticked.
    ''' </summary>
    Private Sub Chk_NettTransRevCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_NettTransRevCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same reset when the expense percentage metric is ticked.
    ''' </summary>
    Private Sub Chk_PercExp_Charts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_PercExp_Charts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Bound through its Handles clause to Chk_PercRev_Charts. It applies the same bar-only reset
    ''' as the other chart metric handlers.
    ''' </summary>
    Private Sub Chk_PercRev_Charts_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PercRev_Charts.CheckedChanged
        If Chk_PercRev_Charts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Ticking this box gives the same result as every other chart metric box: the group is enabled
    ''' and bar is the only type. So the order in which metrics are ticked never changes the final
    ''' chart type state.
    ''' </summary>
    Private Sub Chk_InvTransCBValueCharts_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_InvTransCBValueCharts.Checked = True Then
            Grp_Charts.Enabled = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

End Class
