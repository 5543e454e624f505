Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32.TaskScheduler.V1
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.IO.Path
Imports WINCER_Tab.CustomTabControl
Imports System.Threading.Thread
Imports WINCER_GRD
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Chk_AddSparkline_CBQty_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AddSparkline_CBQty.CheckedChanged
        ' The group is hidden only when neither the quantity nor the value box is ticked. Because
        ' this runs on any change, unticking one box while the other stays ticked still takes the
        ' Else branch and resets the sparkline choices.
        If Chk_AddSparkline_CBQty.Checked = False And Chk_AddSparkline_CBValue.Checked = False Then
            Grp_Sparklines.Visible = False
            ' Clear every sparkline choice on hiding so that no ticked option stays hidden from
            ' view.
            Chk_Monthly_Lines.Checked = False
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        Else
            Grp_Sparklines.Visible = True
            ' Showing or re-showing the group always restores Lines as the only ticked choice.
            ' This overrides anything the user picked before.
            Chk_Monthly_Lines.Checked = True
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This mirrors the quantity handler. Keep the two defaults identical so the result does not
    ''' depend on which box changed.
    ''' </summary>
    Private Sub Chk_AddSparkline_CBValue_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AddSparkline_CBValue.CheckedChanged
        If Chk_AddSparkline_CBValue.Checked = False And Chk_AddSparkline_CBQty.Checked = False Then
            Grp_Sparklines.Visible = False
            Chk_Monthly_Lines.Checked = False
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        Else
            Grp_Sparklines.Visible = True
            Chk_Monthly_Lines.Checked = True
            Chk_Monthly_Columns.Checked = False
            Chk_Monthly_WinLoss.Checked = False
        End If
    End Sub

    Private Sub Chk_Chart4NettTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Chart4NettTrans.CheckedChanged
        ' The chart group stays visible while either the net or the percentage box is ticked.
        If Chk_Chart4NettTrans.Checked = False And Chk_Chart4PercTrans.Checked = False Then
            Grp_Charts.Visible = False
            ' Clear all six chart choices on hiding so that none stays ticked while unseen.
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False

        Else
            Grp_Charts.Visible = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            ' Bar is the single default chart. The other five are reset on every change.
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' This mirrors the net handler. The defaults in both handlers must be changed together.
    ''' </summary>
    Private Sub Chk_Chart4PercTrans_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Chart4PercTrans.CheckedChanged
        If Chk_Chart4PercTrans.Checked = False And Chk_Chart4NettTrans.Checked = False Then
            Grp_Charts.Visible = False
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False

        Else
            Grp_Charts.Visible = True
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = False

        End If
    End Sub
End Class
