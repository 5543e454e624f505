' On load, sets the quick-tip text from the GSTCAAT_SelectState flag, then presets both date
' pickers to an April-to-March period chosen from today's date.
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_GSTR2_HSNSAC_Summary
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GSTR2_HSNSAC_Summary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState Then
            QuickTip = "GSTR2 HSNSAC Summary"
        Else
            QuickTip = "TCAAT_GSTR2_HSNSACSummary"
        End If

        ' Any exception is swallowed, leaving the pickers unchanged.
        Try
            'Selecting FY AS Per Current Date
            Dim FY_StartYear As Integer
            Dim FY_EndYear As Integer


            ' January–June ends the period this year: May 2024 gives 1 April 2023 to 31 March
            ' 2024, August 2024 gives 1 April 2024 to 31 March 2025.
            If DateTime.Today.Month < 7 Then
                FY_EndYear = DateTime.Today.Year
            Else
                FY_EndYear = DateTime.Today.Year + 1
            End If

            FY_StartYear = FY_EndYear - 1

            Dim StrtDt As New Date(FY_StartYear, 4, 1)
            Dim EndDt As New Date(FY_EndYear, 3, 31)

            Dtp_StartDate.Value = StrtDt
            Dtp_EndDate.Value = EndDt

        Catch ex As Exception

        End Try
    End Sub

End Class
