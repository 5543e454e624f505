' Fills Ary_CashTransUnsecuredLoan4Ledgers with the names of ledgers whose parent contains
' 'Unsecured Loan', read through a Tally ODBC connection. The list is cleared first, so a failed
' query leaves it empty and the error appears in a message box.
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub CashTransUnsecuredLoan4Ledgers()
        Try
            Ary_CashTransUnsecuredLoan4Ledgers.Clear()
            Dim conn As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which selects the
                ' DSN of matching bitness.
                If IntPtr.Size = 4 Then 'For 32 bit Operating System
                    conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then 'For 64 bit Operating System
                    conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim sql As String = ""
            Dim adp As Odbc.OdbcDataAdapter
            Dim dr As DataRow
            sql = ""
            sql = "Select $Name From Ledger Where $Parent Contains 'Unsecured Loan'"
            ' If the connection fails, the outer Catch shows the error.
            conn.Open()
            Try
                adp = New Odbc.OdbcDataAdapter(sql, conn)
                adp.Fill(dt)
            Finally
                ' Runs even when Fill throws, so the connection is released before the error
                ' reaches the outer Catch.
                conn.Close()
                conn.Dispose()
            End Try

            For Each dr In dt.Rows
                ' Column 0 is $Name, the only field selected.
                Ary_CashTransUnsecuredLoan4Ledgers.Add(dr(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
