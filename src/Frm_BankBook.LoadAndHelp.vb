' Sets up a bank daybook form: on load it sets a default April-to-March date range, hides
' Grp_OBCB, then calls GettingActiveFinYearStart, GettingActiveFinYearEnd and LoadLedger in that
' order. The help button opens the same help topic from one of two help files.
Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    Private Sub Frm_BankBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GlobalVariable1.QuickTip = "Daybook - Bank Book"
        Try
            Dim fyear As Integer
            ' Months January to June end the range in March of this year, July to December in
            ' March of next year; for example in August 2024 fyear is 2025, giving 1 April 2024 to
            ' 31 March 2025.
            If Date.Today.Month < 7 Then
                fyear = Date.Today.Year
            Else
                fyear = Date.Today.Year + 1
            End If
            Dim FromDate As New Date(fyear - 1, 4, 1)
            Dim ToDate As New Date(fyear, 3, 31)
            Dtp_StartDate.Value = FromDate
            Dtp_EndDate.Value = ToDate
            Grp_OBCB.Visible = False

            ' Each call has its own empty Catch, so an exception in one still lets the later calls
            ' run.
            Try
                GettingActiveFinYearStart()
            Catch ex As Exception

            End Try
            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception

            End Try
            Try
                LoadLedger()
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try


    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' When TCAAT_Pro_SelectState is True the gReHelpFile_TCPro file is used, otherwise
            ' TCAAT_gReHelpFile.
            If (TCAAT_Pro_SelectState) = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "BankTransactions.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "BankTransactions.html")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
