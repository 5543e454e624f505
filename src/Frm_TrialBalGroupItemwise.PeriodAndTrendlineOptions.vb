' Keeps the form's report options consistent. Picking the gateway radio button disables GroupBox7,
' and picking the custom one re-enables it. Ticking trendlines locks the report to closing balance
' only and opens the sparkline dialog, while unticking re-enables the other options.
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' The handler fires on both checking and unchecking, so it acts only when checked and
        ' leaves re-enabling to Rb_Custom's handler.
        If Rb_TallyGateway.Checked Then
            GroupBox7.Enabled = False
        End If
    End Sub


    Private Sub Rb_Custom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked Then
            GroupBox7.Enabled = True
        End If
    End Sub


    Private Sub Chk_Trendlines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_Trendlines.CheckedChanged
        If Chk_Trendlines.Checked Then

            'Reset all Checkboxes
            Chk_ShowOpBal.Checked = False : Chk_ShowOpBal.Enabled = False
            Chk_ShowNetTrans.Checked = False : Chk_ShowNetTrans.Enabled = False
            Chk_ShowTrans.Checked = False : Chk_ShowTrans.Enabled = False
            Chk_ShowAllAcs.Checked = False : Chk_ShowAllAcs.Enabled = False

            Chk_ShowPerc.Checked = False : Chk_ShowPerc.Enabled = False
            ' Closing balance stays enabled, so it remains the one option the user can still
            ' change.
            Chk_ShowClBal.Checked = True

            Dim Frm_SparkLines4TCAAT As New Frm_SparkLines4TCAAT
            ' ShowDialog blocks until the sparkline form closes, so this handler finishes only
            ' after that.
            Frm_SparkLines4TCAAT.ShowDialog()
        Else
            ' Only the enabled state is restored here, so the options cleared above stay unticked
            ' until the user ticks them again.
            Chk_ShowOpBal.Enabled = True
            Chk_ShowNetTrans.Enabled = True
            Chk_ShowTrans.Enabled = True
            Chk_ShowAllAcs.Enabled = True
            Chk_ShowPerc.Enabled = True
        End If
    End Sub

End Class
