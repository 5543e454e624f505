' Fills the form's list Ary_CashTransInvestment4Ledgers with the names of ledgers whose parent
' contains 'Investment', read over ODBC, and shows a message box if the read fails.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form

    Private Sub CashTransInvestmentAcs4Ledgers()

        Try
            ' Cleared first so each call replaces the previous results rather than appending to
            ' them.
            Ary_CashTransInvestment4Ledgers.Clear()
            Dim odbcCon As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                ' The DSN is picked by process bitness: IntPtr.Size is 4 in a 32-bit process and 8
                ' in a 64-bit one.
                If IntPtr.Size = 4 Then
                    '32 bit
                    odbcCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64 bit
                    odbcCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                End If

            Catch ex As Exception
            End Try

            Dim sSql As String = ""
            sSql = "Select $Name From Ledger Where $Parent Contains 'Investment'"
            Try
                ' Close in Finally runs even when Open or Fill throws, and the exception still
                ' reaches the outer Catch.
                odbcCon.Open()
                Dim CMD As New Odbc.OdbcDataAdapter(sSql, odbcCon)
                CMD.Fill(dt)
            Finally
                odbcCon.Close()
            End Try
            For Each dr As DataRow In dt.Rows
                ' Only the first column, $Name, is kept from each row.
                Ary_CashTransInvestment4Ledgers.Add(dr(0))
            Next
        Catch ex As Exception
            ' A failed connection or query leaves the list empty, because it was cleared at the
            ' start.
            MessageBox.Show("Investment ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
End Class
