' Fills Ary_SalaryPayableLedgers with the names of ledgers whose parent includes 'Salary Payable',
' read over ODBC from a local Tally server on port 9000. The ODBC DSN is chosen to match the
' process's bitness before the query runs.
Imports System.Data.Odbc

Partial Public Class Frm_Audit_MISDetails
    Inherits Form

    Private Sub LongPendingSalaryPayable4Ledgers()
        Try
            ' Cleared first so each call replaces the list instead of appending to it.
            Ary_SalaryPayableLedgers.Clear()
            Dim tally_Salary_Payable_Ledgers As New OdbcConnection()
            Dim dt_tally_Salary_Payable_Ledgers As New DataTable
            Try
                ' A 4-byte IntPtr means a 32-bit process and an 8-byte IntPtr a 64-bit one, and
                ' each needs its own DSN; any other size leaves the connection without a
                ' connection string, so Open throws.
                If IntPtr.Size = 4 Then
                    '32 bit
                    tally_Salary_Payable_Ledgers = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64 bit
                    tally_Salary_Payable_Ledgers = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim qry_Salary_Payable_Ledgers As String
            qry_Salary_Payable_Ledgers = ""
            ' Contains matches any parent name that includes the text, and only $Name is selected,
            ' so each row has one column.
            qry_Salary_Payable_Ledgers = "Select $Name From Ledger " &
                     "Where $Parent Contains 'Salary Payable'"
            ' If the open or query fails, the outer Catch reports the error and the list stays
            ' empty.
            Try
                tally_Salary_Payable_Ledgers.Open()
                Dim da_Salary_Payable_Ledgers As New OdbcDataAdapter(qry_Salary_Payable_Ledgers, tally_Salary_Payable_Ledgers)
                da_Salary_Payable_Ledgers.Fill(dt_tally_Salary_Payable_Ledgers)
            Finally
                ' Runs even when Fill throws, so the connection is closed before the error reaches
                ' the outer Catch.
                tally_Salary_Payable_Ledgers.Close()
            End Try
            For Each row_ledgers As DataRow In dt_tally_Salary_Payable_Ledgers.Rows
                ' Column 0 is $Name.
                Ary_SalaryPayableLedgers.Add(row_ledgers(0))
            Next
        Catch ex As Exception
            MessageBox.Show("Salary payable ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
