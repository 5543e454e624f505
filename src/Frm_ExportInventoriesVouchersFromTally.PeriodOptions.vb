' Switches two period pickers between gateway and custom modes: each radio pair shows or hides its
' own group box (GroupBox4 for the first pair, GroupBox2 for the second), and choosing custom
' first calls GettingActiveFinYearStart and GettingActiveFinYearEnd.
Imports System.Data.SqlClient
Imports WINCER_GRD

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged fires both when a button gains and when it loses its check, so only the
        ' newly checked button acts.
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False

        End If
    End Sub

    Private Sub Rb_TallyGateway1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway1.CheckedChanged
        If Rb_TallyGateway1.Checked = True Then
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Both calls run each time Custom is chosen, before the box appears.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    Private Sub Rb_Custom1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom1.CheckedChanged
        If Rb_Custom1.Checked = True Then
            ' Mirrors Rb_Custom, but for GroupBox2.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox2.Visible = True
        End If
    End Sub

End Class
