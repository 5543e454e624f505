' Reads the company's audited-up-to date from a local Tally ODBC source into LastEnteredDate,
' choosing the 32-bit or 64-bit DSN to match the running process.
Imports WINCER_GRD
Imports Microsoft.Win32.TaskScheduler
Partial Public Class Frm_DebtorFollowUp
    Inherits Form

    Private Sub ReadLastEnteredDate()
        Dim Odbc_Connection As New Odbc.OdbcConnection
        Dim StrQuery As String
        Dim dt As DataTable
        Dim da As Odbc.OdbcDataAdapter
        Dim dr As DataRow
        dt = New DataTable
        Try
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so each size maps to its
            ' own DSN.
            If IntPtr.Size = 4 Then 'Checks if the process is 32 bit or not
                Odbc_Connection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                Odbc_Connection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
        Catch ex As Exception

        End Try
        StrQuery = ""
        StrQuery = "Select $AuditedUpto From Company"
        Try
            Odbc_Connection.Open()
            da = New Odbc.OdbcDataAdapter(StrQuery, Odbc_Connection)
            da.Fill(dt)
        Finally
            Odbc_Connection.Close()
        End Try
        ' With several rows the last row's first column wins; with no rows LastEnteredDate keeps
        ' its earlier value.
        For Each dr In dt.Rows
            LastEnteredDate = dr(0)
        Next
    End Sub

End Class
