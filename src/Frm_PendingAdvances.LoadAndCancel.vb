' On load, presets both date pickers to an April-to-March year; cancelling simply closes the form.
Partial Public Class Frm_PendingAdvances
    Inherits System.Windows.Forms.Form

    Private Sub Frm_PendingAdvances_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim currentYear As Integer
            ' Before July the range ends this March, so from April through June it covers the year
            ' just ended; from July on it ends next March.
            If DateTime.Today.Month < 7 Then
                currentYear = DateTime.Today.Year
            Else
                currentYear = DateTime.Today.Year + 1
            End If

            Dim startDate As New Date(currentYear - 1, 4, 1)
            Dim endDate As New Date(currentYear, 3, 31)


            Me.Dtp_StartDate.Value = startDate
            Me.Dtp_EndDate.Value = endDate

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
