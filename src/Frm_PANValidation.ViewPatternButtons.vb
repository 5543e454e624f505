' Opens a modal viewer chosen by the checked radio button, or a tip form from a second button;
' each form is created per click, shown with ShowDialog, then disposed after it closes.
Partial Public Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    Private Sub Btn_ViewPattern_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ViewPattern.Click
        Try
            ' The options are tested in order PAN, TAN, GSTIN, so the first checked one wins; if
            ' none is checked, nothing opens.
            If RB_PAN.Checked = True Then
                Dim ObjView As Frm_ViewPAN
                ObjView = New Frm_ViewPAN
                ObjView.ShowDialog()
                ' ShowDialog does not dispose the form when it closes, so it is disposed here once
                ' the dialog returns.
                ObjView.Dispose()
            ElseIf RB_TAN.Checked = True Then
                Dim TANView As Frm_ViewTAN
                TANView = New Frm_ViewTAN
                TANView.ShowDialog()
                TANView.Dispose()
            ElseIf Rb_GSTIN.Checked = True Then
                Dim GSTINView As Frm_ViewGSTIN
                GSTINView = New Frm_ViewGSTIN
                GSTINView.ShowDialog()
                GSTINView.Dispose()

            End If
        Catch ex As Exception
            ' Any exception from creating or showing a viewer is shown to the user in a message
            ' box instead of propagating.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub Btn_ViewPattern1_Click(sender As System.Object, e As System.EventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_ViewPattern2_Click(sender As System.Object, e As System.EventArgs)
        Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This handler has no Try block, so an exception here is not caught in this method.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As System.Object, e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim ObjTIP As Frm_TCAAT_TipOftheDay
        ObjTIP = New Frm_TCAAT_TipOftheDay
        ObjTIP.ShowDialog()
        ObjTIP.Dispose()
    End Sub
End Class
