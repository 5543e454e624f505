' Refills Ary_BadDebtorsLedgers with the names of every ledger whose primary group is 'Bad Debts',
' read from Tally through ODBC on port 9000.
Imports System.Data.Odbc

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub BadDebts4Ledgers()
        Try

            ' Cleared first, so a failure later leaves the list empty rather than holding stale
            ' names.
            Ary_BadDebtorsLedgers.Clear()

            Dim Conn As New Data.Odbc.OdbcConnection
            Dim DT = New DataTable
            Try
                ' The DSN follows process bitness: 4-byte pointers mean a 32-bit process, 8-byte a
                ' 64-bit one.
                If IntPtr.Size = 4 Then
                    Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim Qry As String = ""
            Qry = "Select $Name From Ledger Where $_PrimaryGroup = 'Bad Debts'"

            ' Any failure from here is passed on to the caller by the outer Catch.
            Try
                Conn.Open()
                Dim Adp = New Data.Odbc.OdbcDataAdapter(Qry, Conn)
                Adp.Fill(DT)
            Finally
                ' Runs even when Open or Fill throws.
                Conn.Close()
                Conn.Dispose()
            End Try

            For Each Row As DataRow In DT.Rows
                ' Column 0 is the only selected field, $Name.
                Ary_BadDebtorsLedgers.Add(Row(0))
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
