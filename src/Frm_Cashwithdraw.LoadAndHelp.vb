' On load, sets the start and end date pickers to an April 1 to March 31 span, with the year
' chosen from today's month.
Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Cashwithdraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception is caught and ignored, so the pickers keep whatever values they already
        ' held.
        Try
            Dim Current_FY_start As Integer
            ' Months 1–6 of year Y give April 1 of Y−1 to March 31 of Y; months 7–12 give April 1
            ' of Y to March 31 of Y+1.
            If (DateTime.Today.Month < 7) Then
                Current_FY_start = DateTime.Today.Year
            Else
                Current_FY_start = DateTime.Today.Year + 1
            End If
            ' Current_FY_start is the span's ending year, so the start is one year earlier.
            Dim Start_FY As DateTime = New DateTime(Current_FY_start - 1, 4, 1)
            Dim END_FY As DateTime = New DateTime(Current_FY_start, 3, 31)
            Dtp_StartDate.Value = Start_FY
            Dtp_EndDate.Value = END_FY
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub

End Class
