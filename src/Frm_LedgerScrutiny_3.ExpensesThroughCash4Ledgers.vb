' Fills Ary_ExpensesThroughCash4Ledgers with the names of ledgers in the four expense or
' expenditure primary groups, read over ODBC from a Tally source on port 9000. Any error is shown
' in a message box instead of being raised.
Imports System.Data.Odbc

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub ExpensesThroughCash4Ledgers()
        Try
            ' Cleared first, so a failure leaves the list empty or partly filled.
            Ary_ExpensesThroughCash4Ledgers.Clear()
            Dim Tally_Connection As New OdbcConnection
            Dim MyTable As New DataTable

            Try
                ' A 32-bit process picks the 32-bit DSN and a 64-bit process the 64-bit one; with
                ' any other size the connection keeps no connection string, so Open throws.
                If IntPtr.Size = 4 Then
                    Tally_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Tally_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim StrSql As String = ""
            StrSql = "Select $Name From Ledger Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Direct Expenditure' Or $_PrimaryGroup = 'Indirect Expenditure')"

            Tally_Connection.Open()
            Try
                Dim Tally_Adapter As New OdbcDataAdapter(StrSql, Tally_Connection)
                Tally_Adapter.Fill(MyTable)
            Finally
                ' Runs even when Fill throws, so the connection never stays open.
                Tally_Connection.Close()
            End Try

            For Each row1 As DataRow In MyTable.Rows
                ' Only the first column, $Name, is taken from each row.
                Ary_ExpensesThroughCash4Ledgers.Add(row1(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
