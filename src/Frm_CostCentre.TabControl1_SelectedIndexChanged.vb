' Switching to the tab named TabPage2 runs an Educational Mode check, and when EduMode is "Yes"
' the form ends the progress bar, informs the user and closes.
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If TabControl1.SelectedTab.Name = "TabPage2" Then
                EducationalMode()
                ' EduMode is read only after EducationalMode() has run, and any exception is
                ' swallowed, leaving the form open.
                If EduMode = "Yes" Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("This function cannot be performed when Tally is in Educational Mode.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
