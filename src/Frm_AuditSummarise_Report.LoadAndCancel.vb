' On load, fills the date pickers with an April-to-March financial year and runs two helper calls;
' cancel closes the form and turns screen updating and alerts back on in the add-in's host
' application.
Imports System.Management

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    Private Sub Frm_AuditSummarise_Report_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Summarise"
        Try
            Dim startdate As DateTime
            Dim year As Integer
            Dim enddate As DateTime

            ' January to June belong to the year ending this March, so May 2024 gives 1 Apr 2023
            ' to 31 Mar 2024, while August 2024 gives 1 Apr 2024 to 31 Mar 2025.
            If DateTime.Today.Month < 7 Then
                year = DateTime.Today.Year
            Else
                year = DateTime.Today.Year + 1
            End If
            startdate = New DateTime(year - 1, 4, 1)
            enddate = New DateTime(year, 3, 31)
            Dtp_StartDate.Value = startdate
            Dtp_EndDate.Value = enddate
            ' Separate Try blocks let the second call run even if the first throws.
            Try
                GettingActiveFinYearStart()
            Catch ex As Exception
            End Try
            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click

        Me.Close()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
