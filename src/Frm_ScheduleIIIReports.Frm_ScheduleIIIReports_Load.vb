' Loads the Schedule-III report form by offering three template formats, then reading the current
' and previous financial year start and end dates from Tally over ODBC into form-level fields. The
' date text is cut to its part before the first space, and a short year label is built from the
' current year's dates. If the query fails, the error is shown and the form closes before any date
' handling.
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports System.Math
Partial Public Class Frm_ScheduleIIIReports
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ScheduleIIIReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Schedule-III"
        Try
            Cbo_SelectTemplates.Items.Clear()
            Cbo_SelectTemplates.Items.Add("Format 1")
            Cbo_SelectTemplates.Items.Add("Format 2")
            Cbo_SelectTemplates.Items.Add("Format 3")
        Catch ex As Exception

        End Try
        Cbo_SelectTemplates.SelectedIndex = 0

        Try
            Dim cn As New OdbcConnection
            Dim dt As New DataTable
            Dim da As OdbcDataAdapter
            Dim strv As String

            Try
                ' A 32-bit process uses the 32-bit DSN and a 64-bit one uses the 64-bit DSN; any
                ' other size leaves a connection with no string, so Open throws into the outer
                ' Catch.
                If IntPtr.Size = 4 Then
                    cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            strv = ""

            strv = "Select $_ThisYearBeg, $_ThisYearEnd, $_PrevYearBeg, $_PrevYearEnd From StatCompanyOperations"

            cn.Open()
            Try
                da = New OdbcDataAdapter(strv, cn)
                da.Fill(dt)
            Finally
                cn.Close()
            End Try

            ' With several rows the last one wins; with none, the four fields keep their earlier
            ' values.
            For Each ro As DataRow In dt.Rows
                FinancialCurrentStartDate = ro(0).ToString
                FinancialCurrentEndDate = ro(1).ToString
                FinancialPreviousStartDate = ro(2).ToString
                FinancialPreviousEndDate = ro(3).ToString
            Next

        Catch ex As Exception
            ' Without the year's dates no report can be built, so the form closes.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try

        ' Keeps only the text before the first space, so "01-04-2023 00:00:00" becomes
        ' "01-04-2023".
        Dim Split_FinancialCurrentStartDate() As String = FinancialCurrentStartDate.Split(" ")
        FinancialCurrentStartDate = Split_FinancialCurrentStartDate(0).ToString

        Dim Split_FinancialCurrentEndDate() As String = FinancialCurrentEndDate.Split(" ")
        FinancialCurrentEndDate = Split_FinancialCurrentEndDate(0).ToString

        Dim Split_FinancialPreviousStartDate() As String = FinancialPreviousStartDate.Split(" ")
        FinancialPreviousStartDate = Split_FinancialPreviousStartDate(0).ToString

        Dim Split_FinancialPreviousEndDate() As String = FinancialPreviousEndDate.Split(" ")
        FinancialPreviousEndDate = Split_FinancialPreviousEndDate(0).ToString

        ' With "1-Apr-2023" and "31-Mar-2024" this gives "2023-24"; a date with fewer than three
        ' hyphen parts throws here, and the error is swallowed, leaving the label unset or as
        ' "2023-".
        Try
            Dim SplitCurrentfinancialyear() As String = FinancialCurrentStartDate.Split("-")
            CurrentFinancialYear = SplitCurrentfinancialyear(2).ToString & "-"
            Dim SplitCurrentfinancialyearEnd() As String = FinancialCurrentEndDate.Split("-")
            Dim YearEnd As String = SplitCurrentfinancialyearEnd(2).ToString
            YearEnd = YearEnd.Substring(YearEnd.Length - 2)
            CurrentFinancialYear += YearEnd
        Catch ex As Exception

        End Try
    End Sub

End Class
