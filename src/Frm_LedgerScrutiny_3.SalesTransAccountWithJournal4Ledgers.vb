' Reloads Ary_SalesAccountLedgers with the names of ledgers whose primary group is Sales Accounts,
' read over ODBC from a Tally server on port 9000. The DSN is picked by process bitness, the query
' fills a DataTable, and each row's name is then appended. Any error is shown in a message box
' instead of propagating.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Threading.Thread
Imports System.Data.Odbc

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    Private Sub SalesTransAccountWithJournal4Ledgers() 'FOR ALL SALES ACCOUNTS
        Try
            ' Clearing first means a failed fetch leaves the list empty rather than holding names
            ' from an earlier run.
            Ary_SalesAccountLedgers.Clear()

            '.....FETCH Sales Account Ledgers and insert into Ary_SalesAccountLedgers

            Dim ODBC_Connection As New Odbc.OdbcConnection
            Dim ODBCDt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the matching DSN
                ' is chosen.
                If IntPtr.Size = 4 Then
                    ODBC_Connection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" + "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBC_Connection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" + "SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Sqlstr As String = ""

            'Checked only Grps & Subgrps of Hierarchy Ledger List  - $_PrimaryGroup does not include Sub-grps list
            Sqlstr = "" & _
                        "Select $Name From Ledger Where $_PrimaryGroup = 'Sales Accounts'"

            ODBC_Connection.Open()
            Try
                Dim da As New Odbc.OdbcDataAdapter(Sqlstr, ODBC_Connection)
                da.Fill(ODBCDt)
            Finally
                ' Closing in Finally releases the connection even when Fill throws; that exception
                ' then reaches the outer Catch.
                ODBC_Connection.Close()
            End Try

            For Each dr As DataRow In ODBCDt.Rows
                ' The query selects only $Name, so column 0 holds one ledger name per row.
                Ary_SalesAccountLedgers.Add(dr.Item(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
