' Shows or hides the custom voucher date group as the voucher source radio buttons change, loading
' the active financial year start and end before the group appears.
Imports System.Data.SqlClient
Imports System.Management
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        ' Both buttons raise this event when either changes, so the Checked test keeps the
        ' unchecking button from acting.
        If Rb_TallyGateway_Vch.Checked = True Then
            Grp_Custom_Vch.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If Rb_Custom_Vch.Checked = True Then
            ' Runs on each switch to custom, before the group becomes visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()

            Grp_Custom_Vch.Visible = True
        End If
    End Sub
End Class
