' On load, sets QuickTip from GSTCAAT_SelectState and presets both date pickers to an
' April-to-March year, silently ignoring any exception while doing so.
Partial Public Class Frm_GSTR3B
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GSTR3B_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState = True Then
            QuickTip = "GSTR-3B"
        Else
            QuickTip = "TCAAT_GSTR3B"
        End If

        'Set start date to April 1
        Dim yr, yr2 As Integer
        Try
            ' Before July the range is the year just ended (May 2024 gives 1 Apr 2023 to 31 Mar
            ' 2024); from July on, the current one (August 2024 gives 2024 to 2025).
            If Today.Month < 7 Then
                yr = Today.Year
            Else
                yr = (Today.Year) + 1
            End If
            yr2 = yr - 1

            Dim StartDate As Date = New Date(yr2, 4, 1)
            Dim EndDate As Date = New Date(yr, 3, 31)
            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate
        Catch ex As Exception
        End Try

    End Sub

End Class
