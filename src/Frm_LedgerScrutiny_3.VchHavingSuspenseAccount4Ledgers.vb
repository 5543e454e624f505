' Loads the names of all ledgers whose parent group is 'Suspense A/c' from a local Tally ODBC
' source into Ary_SuspenseAccountLedgers, reporting any failure in a message box.
Imports System.Data.Odbc

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub VchHavingSuspenseAccount4Ledgers()
        Try
            ' Clearing first means a failed query leaves the list empty, not holding stale names.
            Ary_SuspenseAccountLedgers.Clear()
            Dim tallyODBCConnection As OdbcConnection = New OdbcConnection()
            Dim dt As DataTable = New DataTable()
            Try
                ' A 32-bit process gets the 32-bit DSN and a 64-bit process the 64-bit one.
                If (IntPtr.Size = 4) Then
                    tallyODBCConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    tallyODBCConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim TQuery As String = ""
            TQuery = "Select $Name From Ledger Where $Parent = 'Suspense A/c'"
            Try
                tallyODBCConnection.Open()
                Dim Da As OdbcDataAdapter = New OdbcDataAdapter(TQuery, tallyODBCConnection)
                Da.Fill(dt)
            Finally
                ' This runs even when Open or Fill throws, before the outer catch shows the error.
                tallyODBCConnection.Close()
                tallyODBCConnection.Dispose()
            End Try
            For Each row As DataRow In dt.Rows
                ' Only column 0, the selected $Name, is stored.
                Ary_SuspenseAccountLedgers.Add(row.Item(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
