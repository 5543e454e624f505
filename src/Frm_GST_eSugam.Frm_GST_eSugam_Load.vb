' On load, sets a quick-tip key and fills both date pickers with an April-to-March year range.
Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GST_eSugam_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "TCAAT_GSTeSugam"

        Try
            Dim year As Integer

            ' January to June give the range ending this March 31; July onward give next year's,
            ' so in August it runs from this April 1 to next March 31.
            If Date.Today.Month < 7 Then
                year = Date.Today.Year
            Else
                year = Date.Today.Year + 1
            End If

            Dim StartDate = New DateTime(year - 1, 4, 1)
            Dim EndDate = New DateTime(year, 3, 31)

            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate

        Catch ex As Exception

        End Try
    End Sub
End Class
