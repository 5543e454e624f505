' Reloads Ary_SalesAccountLedgers with the names of every Tally ledger whose primary group is
' 'Sales Accounts', read over ODBC.
Imports System.Data.Odbc
Imports BL
Imports Microsoft.Office.Interop
Imports System.Net.Mail


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form


    Private Sub SalesTransAccountWithJournal4Ledgers()
        Try
            ' Clearing first keeps repeated calls from stacking duplicates, and leaves the list
            ' empty if the query later fails.
            Ary_SalesAccountLedgers.Clear()
            Dim Tally_OBDC_Connection As New OdbcConnection
            Dim DBCT_ds As DataSet
            Dim DBCT_da As OdbcDataAdapter
            Dim DBCT_dt As New DataTable
            Dim DBCT_cmd As OdbcCommand
            Dim DBCT_str As String

            Try
                ' The DSN must match the process bitness, so 4-byte pointers pick the 32-bit DSN
                ' and 8-byte pointers the 64-bit one.
                If IntPtr.Size = 4 Then
                    '=> Is 32-bit.
                    Tally_OBDC_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '=> Is 64-bit.
                    Tally_OBDC_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            DBCT_str = ""
            DBCT_str = "Select $Name From Ledger Where $_PrimaryGroup = 'Sales Accounts'"
            Try
                Tally_OBDC_Connection.Open()
                DBCT_da = New OdbcDataAdapter(DBCT_str, Tally_OBDC_Connection)
                DBCT_da.Fill(DBCT_dt)
            Finally
                ' Finally closes the connection even when Open or Fill throws. The outer Catch
                ' then swallows that error silently.
                Tally_OBDC_Connection.Close()
            End Try
            For Each row As DataRow In DBCT_dt.Rows
                ' Item(0) is $Name, the only column selected.
                Ary_SalesAccountLedgers.Add(row.Item(0))
            Next
        Catch ex As Exception

        End Try

    End Sub

End Class
