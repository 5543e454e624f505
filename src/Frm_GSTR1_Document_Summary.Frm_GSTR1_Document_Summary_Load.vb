' On load, sets the quick-tip text from the selected-state flag and presets the two date pickers
' to an April-to-March financial year.
Partial Public Class Frm_GSTR1_Document_Summary
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GSTR1_Document_Summary_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If GlobalVariable1.GSTCAAT_SelectState Then
            GlobalVariable1.QuickTip = "GSTR1 Doc. Summary"
        Else
            GlobalVariable1.QuickTip = "TCAAT_GSTR1DocSummary"
        End If

        Try
            'Assign FY to DtP

            Dim FY As Integer
            ' Months before July select the year ending this March; from July on, the next one.
            ' For example, in August of year Y the range is 1 April Y to 31 March Y+1.
            If Date.Today.Month < 7 Then
                FY = Date.Today.Year
            Else
                FY = Date.Today.Year + 1
            End If
            Dim DtP_FY_Start As New Date(FY - 1, 4, 1)
            Dim DtP_FY_End As New Date(FY, 3, 31)

            Dtp_StartDate.Value = DtP_FY_Start
            Dtp_EndDate.Value = DtP_FY_End

        Catch ex As Exception

        End Try
    End Sub

End Class
