' Refills Ary_ExpensesThroughCash4Ledgers with the names of ledgers whose primary group is one of
' four expense groups, queried through a local ODBC source on port 9000.
Imports System.Data.Odbc
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub ExpensesThroughCash4Ledgers()
        Try
            ' Cleared first, so any failure below leaves the list empty rather than holding
            ' earlier names, and the error is reported.
            Ary_ExpensesThroughCash4Ledgers.Clear()
            Dim ConnectionPath As String
            Dim oCon As New OdbcConnection
            Dim oDTab As New DataTable
            Try
                ' Pointer size picks the 32-bit or 64-bit DSN; any other size, or a swallowed
                ' constructor failure, leaves the bare connection from above, whose Open then
                ' fails into the outer handler.
                If IntPtr.Size = 4 Then
                    ConnectionPath = "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                    oCon = New OdbcConnection(ConnectionPath)
                ElseIf IntPtr.Size = 8 Then
                    ConnectionPath = "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                    oCon = New OdbcConnection(ConnectionPath)
                End If
            Catch ex As Exception
            End Try

            Dim sSQl As String
            sSQl = ""
            sSQl = "Select $Name From Ledger Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Direct Expenditure' Or $_PrimaryGroup = 'Indirect Expenditure')"

            oCon.Open()
            Try
                Dim oDadpt As New Odbc.OdbcDataAdapter(sSQl, oCon)
                oDadpt.Fill(oDTab)
            Finally
                ' Closing in Finally frees the connection even when Fill throws, and the error
                ' still reaches the outer handler.
                oCon.Close()
            End Try

            For Each oRow As DataRow In oDTab.Rows
                ' Column 0 is the only selected field, $Name, so each row adds one name.
                Ary_ExpensesThroughCash4Ledgers.Add(oRow(0))
            Next

        Catch ex As Exception
            MessageBox.Show("Expense ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
