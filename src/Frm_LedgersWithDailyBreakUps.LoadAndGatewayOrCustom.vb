' Toggles the custom-period group from the period radio buttons: selecting the gateway option
' hides it, while selecting the custom option runs GettingActiveFinYearStart and
' GettingActiveFinYearEnd before showing it.
Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    Private Sub Frm_LedgersWithDailyBreakUps_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked Then
            Grp_CustomPeriod.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        ' CheckedChanged also fires when a button is cleared, so only the newly checked button
        ' acts.
        If Rb_Custom.Checked Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomPeriod.Visible = True
        End If
    End Sub
End Class
