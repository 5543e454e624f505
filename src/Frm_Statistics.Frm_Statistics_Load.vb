' Presets both date pickers to an April-to-March year on load, then calls
' GettingActiveFinYearStart, silently ignoring any error from either step.
Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Statistics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Statistics"

        '--------------- Set date Range Starts--------------

        Try
            Dim CurrentYear = Date.Today.Month
            Dim CurrentYear1 As Integer
            ' Months before July give the range ending in March of this year: May 2024 yields 1
            ' Apr 2023 to 31 Mar 2024, while August 2024 yields 1 Apr 2024 to 31 Mar 2025.
            If CurrentYear < 07 Then
                CurrentYear1 = Date.Today.Year
            Else
                CurrentYear1 = Date.Today.Year + 1
            End If

            Dim StartDate = New Date(CurrentYear1 - 1, 4, 1)
            Dim EndDate = New Date(CurrentYear1, 3, 31)

            '    Set date Range Starts


            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate

            '    Set date Range Ends

        Catch ex As Exception

        End Try

        ' Being in its own Try, this call still runs if setting the pickers failed.
        Try
            GettingActiveFinYearStart()

        Catch ex As Exception

        End Try
    End Sub
End Class
