' Prepares the bank group summary form: on load it presets the date pickers to an April-to-March
' financial year, Help opens its help topic, and Cancel closes it and turns the host application's
' screen updating and alerts back on.
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    Private Sub Frm_BankSummary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Daybook - Bank Group Summary"
        Try
            Dim financialYearStart As Integer
            ' From January to June the range ends on 31 March this year, and from July on 31 March
            ' next year. In May of year Y, for example, it runs from 1 April Y-1 to 31 March Y.
            If DateTime.Today.Month < 7 Then
                financialYearStart = DateTime.Today.Year
            Else
                financialYearStart = DateTime.Today.Year + 1
            End If
            Dim startDate As New Date(financialYearStart - 1, 4, 1)
            Dim endDate As New Date(financialYearStart, 3, 31)
            Dtp_StartDate.Value = startDate
            Dtp_EndDate.Value = endDate
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "BankGroupSummary.html")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
