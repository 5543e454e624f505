' Reloads a form-level list with the names of ledgers whose primary group contains 'Capital
' Account', read over ODBC from a local source on port 9000. The list is cleared first, the query
' fills a DataTable, and each row's name is then appended; any failure is shown in a message box.
Imports System.Data.Odbc
Imports System.Net.NetworkInformation
Imports Microsoft.Office.Interop


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub CreditsCapitalAccountWithoutCash4Ledgers()

        Try
            ' Clearing first means a failed query leaves the list empty, not stale.
            Ary_CrCapitalAcct4Ledegrs.Clear()
            Dim MyConnection As OdbcConnection = New OdbcConnection
            Dim dt As New DataTable

            Try
                ' IntPtr.Size gives the process bitness, not the Windows bitness, so it selects
                ' the matching 32- or 64-bit DSN.
                If IntPtr.Size = 4 Then 'Checking for 32 bit Windows
                    MyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then 'Checking for 64 bit Windows
                    MyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim strSQLQuery As String = ""

            strSQLQuery = "Select $Name From Ledger Where $_PrimaryGroup Contains 'Capital Account'"

            Try
                MyConnection.Open()
                Dim MyAdapter As New OdbcDataAdapter(strSQLQuery, MyConnection)
                MyAdapter.Fill(dt)
            Finally
                MyConnection.Close()
                MyConnection.Dispose()
            End Try

            For Each row As DataRow In dt.Rows
                ' Only column 0, the selected $Name, is kept.
                Ary_CrCapitalAcct4Ledegrs.Add(row.Item(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
