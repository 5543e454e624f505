' Rebuilds Ary_SundryDebtorsCB4Ledgers with the names of Sundry Debtors ledgers whose closing
' balance is nonzero, read from Tally over ODBC, and shows any error's text in a message box.
Imports System.Data.Odbc

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    Private Sub AdvanceFromCustomer4Ledgers()
        Try
            ' Cleared first, so names from an earlier call are not mixed with this query's
            ' results.
            Ary_SundryDebtorsCB4Ledgers.Clear()

            Dim Con1 As New Odbc.OdbcConnection
            Dim dt1 As New DataTable
            Dim strSQLQuery As String
            Dim Adp1 As Odbc.OdbcDataAdapter

            Dim ODBCException As Exception
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the
                ' matching DSN.
                If IntPtr.Size = 4 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
                ODBCException = ex
            End Try

            strSQLQuery = ""

            strSQLQuery = "Select $Name From Ledger Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance <> 0"

            Con1.Open()
            Try
                Adp1 = New Odbc.OdbcDataAdapter(strSQLQuery, Con1)
                Adp1.Fill(dt1)
            Finally
                ' Runs even when Fill throws, so the connection is closed before the outer handler
                ' shows the error.
                Con1.Close()
            End Try

            For Each dtrow As DataRow In dt1.Rows
                ' Column 0 holds $Name, the query's only column.
                Ary_SundryDebtorsCB4Ledgers.Add(dtrow(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
