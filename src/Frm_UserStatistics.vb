' On load, the form sets the quick tip to "All User", calls GettingActiveFinYearStart and
' GettingActiveFinYearEnd, then presets Dtp_StartDate and Dtp_EndDate to a 1 April to 31 March
' span. Each step has its own Try with an empty Catch, so a failure is swallowed and the later
' steps still run.
Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Friend WithEvents Label1 As Label
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Txt_EndingPeriod As TextBox
    Friend WithEvents Txt_StartingPeriod As TextBox
    Friend WithEvents Btn_QuickTip As Button

    Private Sub Frm_UserStatistics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "All User"
        'Starting Financial Year
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        'Ending Financial Year
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

        'setting dates
        Try
            Dim currfinyear As Integer
            ' January through June keep the current year, and July onward moves to the next year.
            If System.DateTime.Today.Month < 7 Then
                currfinyear = System.DateTime.Today.Year
            Else
                currfinyear = System.DateTime.Today.Year + 1
            End If

            ' In May of year Y, currfinyear is Y, so the range is 1 April Y-1 to 31 March Y. In
            ' August of Y, it is Y+1, so the range is 1 April Y to 31 March Y+1.
            Dim finyearstart = New DateTime(currfinyear - 1, 4, 1)
            Dim finyearend = New DateTime(currfinyear, 3, 31)
            Dtp_StartDate.Value = finyearstart
            Dtp_EndDate.Value = finyearend
        Catch ex As Exception

        End Try
    End Sub

End Class
