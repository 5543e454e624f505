' Hides the voucher period group when the gateway option is chosen and shows it for the custom
' option, after first fetching the active financial year's start and end.
Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        ' CheckedChanged also fires when a button is cleared, so only the newly checked button
        ' acts.
        If Rb_TallyGateway_Vch.Checked = True Then
            Grp_Vch_Period.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If Rb_Custom_Vch.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Vch_Period.Visible = True
        End If
    End Sub
End Class
